Imports System.Globalization
Imports System.IO
Imports System.Text
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Command
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Excel
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Settings
Imports Obdedex.MeasurementFramework.Measurement
Imports Talbelia.AccuGold.ViewModel.Dialogs
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Toast

Namespace ViewModel

    ''' <summary>
    ''' The commands of the main window's menu, buttons and keys.
    ''' </summary>
    Public Class ShellCommands
        ''' <summary>
        ''' Each command is assigned once in ShellViewModel's constructor.
        ''' </summary>
        Public Property NewSession As RelayCommand
        Public Property OpenSession As RelayCommand
        Public Property SaveSession As RelayCommand
        Public Property ExportSession As RelayCommand
        Public Property ShowInformation As RelayCommand
        Public Property ShowMatrix As RelayCommand
        Public Property CloseApplication As RelayCommand
        Public Property NavigateToTab As RelayCommand(Of String)
        Public Property SlideComments As RelayCommand(Of Object)
    End Class

    ''' <summary>
    ''' The main window's view model: the session (new, open, save, export) and the window-wide
    ''' commands. It talks to the window through messages.
    ''' </summary>
    Public Class ShellViewModel
        Inherits ViewModelBase

        ''' <summary>
        ''' The same filter serves both the save and the open dialog.
        ''' </summary>
        Private Const SessionFilter As String = "Accu-Gold sessions (*.agsession)|*.agsession"
        ''' <summary>
        ''' False by default, so a new session clears the comment unless the user sets this.
        ''' </summary>
        Private _carryCommentsOver As Boolean

        ''' <summary>
        ''' The main window; file dialogs open over it.
        ''' </summary>
        Public Property MainWindow As Object
        Public ReadOnly Property Session As Session
        Public ReadOnly Property Commands As New ShellCommands()
        Public ReadOnly Property ListTabViewModel As ListTabViewModel
        Public ReadOnly Property Toast As New ToastViewModel()
        Public Property ExportService As New ExportService()
        ''' <summary>
        ''' Replaceable prompts that return a path, or null or empty when the user cancels.
        ''' </summary>
        Public Property ChooseSessionFileToSave As Func(Of String)
        Public Property ChooseSessionFileToOpen As Func(Of String)

        Public Sub New()
            ' Uses the shared session, so the shell, its list tab and the export dialog all work
            ' on the same measurements.
            Me.New(ViewModelLocator.Session)
        End Sub

        Public Sub New(ByVal session As Session)
            Me.Session = session
            ListTabViewModel = New ListTabViewModel(session)
            ' The lambdas read MainWindow when called, so it can be assigned after construction.
            ChooseSessionFileToSave = Function() WindowServices.AskSaveFile(MainWindow, SessionFilter)
            ChooseSessionFileToOpen = Function() WindowServices.AskOpenFile(MainWindow, SessionFilter)
            With Commands
                .NewSession = New RelayCommand(AddressOf NewSession)
                .OpenSession = New RelayCommand(AddressOf OpenSession)
                .SaveSession = New RelayCommand(AddressOf SaveSession)
                ' Export is a chain of messages whose callbacks start the next step: the export
                ' dialog gives OnExportChosen a choice, which opens the Excel or CSV dialog, which
                ' hands its result to ExportToExcel or ExportToCsv.
                .ExportSession = New RelayCommand(Sub() Messenger.Default.Send(New ShowExportDialogMessage(AddressOf OnExportChosen)))
                .ShowInformation = New RelayCommand(Sub() Messenger.Default.Send(New ShowApplicationInfoDialogMessage()))
                .ShowMatrix = New RelayCommand(Sub() Messenger.Default.Send(New ShowOrActivateMatrixViewMessage()))
                .CloseApplication = New RelayCommand(Sub() WindowServices.CloseWindow(MainWindow))
                ' Enum.Parse is case sensitive and throws for a name that is not in Tab; the
                ' parameter "Wave" becomes Tab.Wave.
                .NavigateToTab = New RelayCommand(Of String)(Sub(tab) Messenger.Default.Send(New TabNavigationMessage With {.Tab = CType([Enum].Parse(GetType(Tab), tab), Tab)}))
                .SlideComments = New RelayCommand(Of Object)(AddressOf SlideComments)
            End With
        End Sub

        ''' <summary>
        ''' Whether a new session keeps the comment.
        ''' </summary>
        Public Property CarryCommentsOver As Boolean
            Get
                Return _carryCommentsOver
            End Get
            Set(value As Boolean)
                _carryCommentsOver = value
                RaisePropertyChanged("CarryCommentsOver")
            End Set
        End Property

        Private Sub NewSession()
            ' An empty session is cleared without asking, so only the comment rule applies.
            If Session.Measurements.Count = 0 Then
                ClearSession()
                Return
            End If
            ' The answer comes back through the callback; any answer except Yes leaves the session
            ' as it is.
            Messenger.Default.Send(New ShowMessageboxMessage With {
                .Title = "New session",
                .Body = "The measurements of this session will be lost. Start a new session?",
                .Style = MsgBoxStyle.YesNo Or MsgBoxStyle.Question,
                .Callback = Sub(answer)
                                If answer = MsgBoxResult.Yes Then ClearSession()
                            End Sub})
        End Sub

        Private Sub ClearSession()
            Session.Measurements.Clear()
            If Not CarryCommentsOver Then
                Session.Comment = String.Empty
            End If
        End Sub

        Private Sub SaveSession()
            Dim fileName = ChooseSessionFileToSave.Invoke()
            If String.IsNullOrEmpty(fileName) Then
                Return
            End If
            ' Asks the view for the current comment text and stores it before writing; Send runs
            ' handlers synchronously, so a receiver's callback has run before the save starts.
            Messenger.Default.Send(New GetCommentText(Sub(text) Session.Comment = text))
            RunWithWaitCursor("Save session", Sub() SessionFile.Save(Session, fileName))
        End Sub

        Private Sub OpenSession()
            Dim fileName = ChooseSessionFileToOpen.Invoke()
            If String.IsNullOrEmpty(fileName) Then
                Return
            End If
            ' A failing Load is reported in a message box titled "Open session".
            RunWithWaitCursor("Open session", Sub() SessionFile.Load(Session, fileName))
        End Sub

        Private Sub SlideComments(ByVal show As Object)
            ' CBool throws for a parameter that is neither a Boolean nor convertible text such as
            ' "True".
            If CBool(show) Then
                Messenger.Default.Send(New SlideCommentsIntoView())
            Else
                Messenger.Default.Send(New SlideCommentsOutOfView())
            End If
        End Sub

        Private Sub OnExportChosen(ByVal choice As ExportChoice)
            ' Cancelled falls through and sends nothing.
            Select Case choice
                Case ExportChoice.Excel
                    Messenger.Default.Send(New ShowExportSessionToExcelDialogMessage(AddressOf ExportToExcel))
                Case ExportChoice.Csv
                    ' Path hands the user's documents folder to the save dialog.
                    Messenger.Default.Send(New ShowExportCsvFileSaveDialog(AddressOf ExportToCsv) With {
                        .Path = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)})
            End Select
        End Sub

        Private Sub ExportToExcel(ByVal settings As SettingsBase)
            ' Nothing is what the Excel dialog hands back when nothing is to be exported.
            If settings Is Nothing Then
                Return
            End If
            ShowWaitCursor(True)
            ' Export may finish later through its callback; a synchronous throw goes to the same
            ' finishing method, so the wait cursor is turned off in both cases.
            Try
                ExportService.Export(settings, Session.Measurements.ToList(), AddressOf OnExcelExportFinished)
            Catch ex As Exception
                OnExcelExportFinished(ex)
            End Try
        End Sub

        ''' <summary>
        ''' The wait cursor goes off first; a failure shows its message, while success brings the
        ''' main window to the front again.
        ''' </summary>
        Private Sub OnExcelExportFinished(ByVal failure As Exception)
            ShowWaitCursor(False)
            If failure IsNot Nothing Then
                ShowError(failure.Message, "Export")
            Else
                Messenger.Default.Send(New BringMainWindowToForeground())
            End If
        End Sub

        Private Sub ExportToCsv(ByVal fileName As String)
            If String.IsNullOrEmpty(fileName) Then
                Return
            End If
            ' Encoding.UTF8 makes File.WriteAllText write a byte order mark ahead of the text.
            RunWithWaitCursor("Export", Sub() File.WriteAllText(fileName, BuildCsv(Session.Measurements), Encoding.UTF8))
        End Sub

        ''' <summary>
        ''' One column per item that the spreadsheet export would write, headed by its label,
        ''' sensor and unit; one row per measurement. Fields are separated by ";".
        ''' </summary>
        Friend Shared Function BuildCsv(ByVal measurements As IEnumerable(Of SingleMeasurement)) As String
            ' The container builds the columns (InfoList) and rows (ItemsList) from the standard
            ' settings, the same selection the spreadsheet export uses.
            Dim container As New ExportDataContainer()
            container.BuildExportDataLists(measurements, Settings.Excel.GetStandardSettings())
            Dim csv As New StringBuilder()
            ' Each header joins label, sensor label and bracketed unit with spaces and drops empty
            ' parts; label "L", sensor "S" and unit "u" give "L S [u]", and without a unit "L S".
            csv.AppendLine(String.Join(";", container.InfoList.Select(Function(info) CsvField(String.Join(" ", {info.Label, info.SensorLabel, If(String.IsNullOrEmpty(info.Unit), Nothing, "[" & info.Unit & "]")}.Where(Function(part) Not String.IsNullOrEmpty(part)))))))
            For Each row In container.ItemsList
                ' Each cell takes the first item of the row whose device, sensor and type match
                ' the column; with no match, Convert.ToString of Nothing gives an empty field, and
                ' the invariant culture writes 1.5 rather than "1,5".
                csv.AppendLine(String.Join(";", container.InfoList.Select(Function(info) CsvField(Convert.ToString(row.Where(Function(item) item.Info.Device = info.Device AndAlso item.Info.Sensor = info.Sensor AndAlso item.Info.Type = info.Type).Select(Function(item) item.Value).FirstOrDefault(), CultureInfo.InvariantCulture)))))
            Next
            Return csv.ToString()
        End Function

        Private Shared Function CsvField(ByVal text As String) As String
            ' A field is quoted only when it holds the separator, a quote or a line break, with
            ' inner quotes doubled: a"b;c becomes "a""b;c"; the text must not be Nothing.
            If text.IndexOfAny({";"c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then
                Return text
            End If
            Return """" & text.Replace("""", """""") & """"
        End Function

        ''' <summary>
        ''' Any exception from work is shown in a message box under the given title, and the wait
        ''' cursor goes off whether the work succeeds or fails.
        ''' </summary>
        Private Sub RunWithWaitCursor(ByVal title As String, ByVal work As Action)
            ShowWaitCursor(True)
            Try
                work()
                ShowWaitCursor(False)
            Catch ex As Exception
                ' The wait cursor goes off before the error box opens over the window.
                ShowWaitCursor(False)
                ShowError(ex.Message, title)
            End Try
        End Sub

        ''' <summary>
        ''' The cursor and message box helpers only send messages; whatever registers for them does
        ''' the showing.
        ''' </summary>
        Private Shared Sub ShowWaitCursor(ByVal show As Boolean)
            Messenger.Default.Send(New WaitCursorMessage With {.ShowWaitCursor = show})
        End Sub

        Private Shared Sub ShowError(ByVal message As String, ByVal title As String)
            Messenger.Default.Send(New ShowSimpleMessageBoxMessage With {.Message = message, .Title = title})
        End Sub
    End Class

End Namespace

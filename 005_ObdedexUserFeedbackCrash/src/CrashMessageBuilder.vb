' Builds a plain-text crash report and a matching XML document for an exception, then hands both
' to subscribers through CrashMessageBuildingFinished. The constructor starts InitAsync on a pool
' thread to gather slow, unchanging facts (referenced assemblies, hardware and OS, installed .NET
' Framework folders) into a CrashMessageInitResult. OnExceptionOccurred later runs
' ExceptionOcurredAsync on another pool thread, which blocks until that init has finished before
' reading it, then adds live data: loaded assemblies, current memory and culture, settings given
' to SetSettings, and NLog targets. The completion callback stores the result in Result and raises
' the event on that worker thread, so UI handlers must marshal to their own thread.
Imports System.Globalization
Imports System.Collections.ObjectModel
Imports System.Text
Imports System.Reflection
Imports System.IO
Imports System.Configuration
Imports NLog
Imports NLog.Config
Imports NLog.Targets
Imports NLog.Layouts
Imports System.Management
Imports System.Windows
Imports System.Xml.Linq

Public Class CrashMessageBuilder

#Region "Explicit thread safety for stuff which is done asynchronously. (E.g. Init)"

	'Initialisation (which can be done asynchronously)
	Private Class CrashMessageInitResult
		Public ReferencedAssemblies As StringBuilder
		Public GeneralSystem As StringBuilder
		Public DotNetVersion As StringBuilder
	End Class
#End Region

	''' <summary>
	''' Checked for Nothing in the constructor.
	''' </summary>
	Private _config As CrashConfiguration
	''' <summary>
	''' The assembly whose references are listed in the report.
	''' </summary>
	Private ReadOnly _assembly As Assembly
	''' <summary>
	''' Nothing from the start of OnExceptionOccurred until ExceptionOcurredFinished stores the
	''' finished report.
	''' </summary>
	Private _result As CrashMessageBuilderResult

	''' <summary>
	''' Stays Nothing until SetSettings is called; the report then says no settings were provided.
	''' </summary>
	Private _settings As ApplicationSettingsBase

	Public Event CrashMessageBuildingFinished As EventHandler(Of CrashMessageBuilderEventArgs)

#Region "Init: Async by default"
	Private Delegate Sub InitDelegate()
	Private ReadOnly _init As New InitDelegate(AddressOf InitAsync)
#End Region

	''' <summary>
	''' Signals when InitAsync has returned; ExceptionOcurredAsync waits on its handle before
	''' reading _initResult.
	''' </summary>
	Private ReadOnly _asyncInitResult As System.Runtime.Remoting.Messaging.AsyncResult

	''' <summary>
	''' Starts as an empty holder whose fields are Nothing; InitAsync replaces the whole object only
	''' after all three sections are built.
	''' </summary>
	Private _initResult As New CrashMessageInitResult

	Public Sub New(ByVal config As CrashConfiguration, ByVal mainAssembly As Assembly)
		If config Is Nothing Then
			Throw New ArgumentNullException("config")
		End If

		If mainAssembly Is Nothing Then
			Throw New ArgumentNullException("mainAssembly")
		End If

		_config = config
		_assembly = mainAssembly
		' Init starts here on a pool thread, so it can run while the application works normally
		' and be done before any crash.
		_asyncInitResult = CType(_init.BeginInvoke(Nothing, Nothing), System.Runtime.Remoting.Messaging.AsyncResult)
	End Sub

	''' <summary>
	''' Read when a report is built, not here, so settings can be set or replaced at any time before
	''' an exception.
	''' </summary>
	Public Sub SetSettings(ByVal settings As ApplicationSettingsBase)
		_settings = settings
	End Sub

	Private Delegate Function ExceptionOcurredDelegate(ByVal ex As Exception) As CrashMessageBuilderResult
	Private ReadOnly _exceptionOcurred As New ExceptionOcurredDelegate(AddressOf ExceptionOcurredAsync)

	Public ReadOnly Property Result As CrashMessageBuilderResult
		Get
			Return _result
		End Get
	End Property


	Public Sub OnExceptionOccurred(ByVal ex As Exception)
		_result = Nothing
		' The exception is passed as the state, so the callback can still report it when building
		' the report fails.
		_exceptionOcurred.BeginInvoke(ex, AddressOf ExceptionOcurredFinished, ex)
	End Sub

	''' <summary>
	''' Runs on the pool thread that built the report, so the event is raised there too.
	''' </summary>
	Private Sub ExceptionOcurredFinished(ByVal ar As IAsyncResult)
		Dim result As CrashMessageBuilderResult
		Try
			' EndInvoke rethrows any exception thrown while the report was being built.
			result = _exceptionOcurred.EndInvoke(ar)
		Catch failure As Exception
			' Then the report holds the exception and the failure, and the event is raised all the same.
			Dim crash As Exception = CType(ar.AsyncState, Exception)
			Dim msg As New StringBuilder
			AddException(msg, crash)
			AddException(msg, failure)
			' The fallback report has empty log content, no attached files and no XML view.
			result = New CrashMessageBuilderResult With {.Heading = crash.Message, .Message = msg, .LogFileContent = New StringBuilder, .IncludeFilesPaths = New Collection(Of String)}
		End Try
		' Stored before the event is raised, so handlers reading Result see this report.
		_result = result
		Dim args As New CrashMessageBuilderEventArgs(result)
		RaiseEvent CrashMessageBuildingFinished(Me, args)
	End Sub

	''' <summary>
	''' Builds into a local holder and publishes it in one assignment at the end.
	''' </summary>
	Private Sub InitAsync()
		Dim initResult As New CrashMessageInitResult
		initResult.ReferencedAssemblies = CreateReferencedAssemblies()
		initResult.GeneralSystem = CreateSystemInfo()

		initResult.DotNetVersion = CreateDotNetVersionInfo()
		_initResult = initResult
	End Sub

	Private Function ExceptionOcurredAsync(ByVal ex As Exception) As CrashMessageBuilderResult

		'Wait for InitAsync finished
		_asyncInitResult.AsyncWaitHandle.WaitOne()
		Dim msg As New StringBuilder
		Dim logFileContent As New StringBuilder
		Dim result As New CrashMessageBuilderResult
		result.Heading = ex.Message
		result.Message = msg
		result.LogFileContent = logFileContent
		' The XML view builds its sections into its own builders, so settings and log targets are
		' read twice per report.
		result.XmlView = BuildXMLView(ex)

		AddException(msg, ex)

		AddLoadedAssemblies(msg)

		AddInitInfo(msg, _initResult.ReferencedAssemblies)


		AddCurrentSystemInfo(msg)
		AddInitInfo(msg, _initResult.GeneralSystem)

		AddInitInfo(msg, _initResult.DotNetVersion)

		AddApplicationSettings(msg)

		AddLogFilePath(msg)
		' The evaluated file names of NLog file targets become the paths of files sent with the
		' report.
		result.IncludeFilesPaths = AddLog()

		Return result
	End Function

	Private Function CreateReferencedAssemblies() As StringBuilder
		Dim referencedAssemblies As AssemblyName()
		Dim result As New StringBuilder
		' Lists the assemblies compiled against, which may differ from those actually loaded and
		' listed by AddLoadedAssemblies.
		referencedAssemblies = _assembly.GetReferencedAssemblies()
		result.AppendLine("Referenced Assemblies: ")
		For Each assemblyName As AssemblyName In referencedAssemblies
			result.AppendLine(assemblyName.FullName)
		Next
		Return result
	End Function

	Private Shared Function CreateSystemInfo() As StringBuilder
		Dim result As New StringBuilder
		result.AppendLine("System Infos:")
		result.AppendLine("Name: " & My.Computer.Name)
		' Any WMI failure is written into the report instead of stopping init; CPU lines after the
		' failing call are then missing.
		Try
			AppendCPUInfo(result)
		Catch ex As Exception
			result.Append("Error while evaluating CPU: " & ex.ToString)
		End Try
		result.Append(vbCrLf)
		' Byte counts become megabytes with four decimals and an invariant decimal point, e.g.
		' 8589934592 bytes / 1024 / 1024 gives "8192.0000 MB".
		result.AppendLine("Total Memory (pysical): " & (My.Computer.Info.TotalPhysicalMemory / 1024 / 1024).ToString("F4", CultureInfo.InvariantCulture) & " MB")
		result.AppendLine("Total Memory (virtual): " & (My.Computer.Info.TotalVirtualMemory / 1024 / 1024).ToString("F4", CultureInfo.InvariantCulture) & " MB")
		result.AppendLine("Installed Culture: " & My.Computer.Info.InstalledUICulture.EnglishName)
		result.AppendLine("OS: " & My.Computer.Info.OSFullName)
		result.AppendLine("Platform: " & My.Computer.Info.OSPlatform)
		result.AppendLine("Version: " & My.Computer.Info.OSVersion)
		Return result
	End Function

	Private Shared Sub AppendCPUInfo(ByVal s As StringBuilder)
		AppendCPUType(s)
		AppendCPUProcessorCount(s)
		AppendCoreCount(s)
		AppendLogicalProcessorCount(s)
	End Sub

	Friend Shared Sub AppendLogicalProcessorCount(ByVal s As StringBuilder)
		s.AppendLine("CPU Logical Processor Count: " & Environment.ProcessorCount)
	End Sub

	Friend Shared Sub AppendCoreCount(ByVal stringBuilder As StringBuilder)
		Dim cores = 0
		' Sums NumberOfCores over every Win32_Processor instance, so two processors with 4 cores
		' each give 8.
		Using worker As New ManagementObjectSearcher("Select * from Win32_Processor"), items As ManagementObjectCollection = worker.Get()
			For Each item As Management.ManagementBaseObject In items
				cores += Integer.Parse(item("NumberOfCores").ToString)
			Next
		End Using
		stringBuilder.AppendLine("CPU Core Count: " & cores)
	End Sub

	Friend Shared Sub AppendCPUProcessorCount(ByVal stringBuilder As StringBuilder)
		' One line is appended per Win32_ComputerSystem instance found.
		Using worker As New ManagementObjectSearcher("Select * from Win32_ComputerSystem"), items As ManagementObjectCollection = worker.Get()
			For Each item As Management.ManagementBaseObject In items
				stringBuilder.AppendLine("CPU Processor Count: " & item("NumberOfProcessors"))
			Next
		End Using
	End Sub

	Private Shared Sub AppendCPUType(ByVal s As StringBuilder)
		s.AppendLine("CPU: ")

		Dim objWMIService As Object
		Dim colItems As Object
		Dim objItem As Object

		' Uses late-bound WMI; each processor adds its device ID, trimmed name and maximum clock
		' speed on one line.
		objWMIService = GetObject("winmgmts:")
		colItems = objWMIService.InstancesOf("Win32_Processor")
		For Each objItem In colItems
			s.Append(objItem.DeviceID & " ")
			s.Append(Trim(objItem.Name & " "))
			s.Append(objItem.MaxClockSpeed & " ")
		Next
		colItems = Nothing
	End Sub

	Private Shared Function CreateDotNetVersionInfo() As StringBuilder
		Dim result As New StringBuilder
		Try
			result.AppendLine("Available Framework Versions:")
			' The pattern "v?.*" matches version folders such as "v4.0.30319"; an error, e.g. a
			' missing Framework folder, is caught below and written into the report.
			For Each d In Directory.GetDirectories(GetDotNetPath(), "v?.*")
				result.AppendLine("32bit: " & Path.GetFileName(d))
			Next
			' The 64-bit folder is checked first because it exists only on 64-bit Windows.
			If Directory.Exists(GetDotNet64Path()) Then
				For Each d In Directory.GetDirectories(GetDotNet64Path(), "v?.*")
					result.AppendLine("64bit: " & Path.GetFileName(d))
				Next
			End If
			result.AppendLine()
			result.AppendLine("Current Framework Version:")
			result.AppendLine(Environment.Version.ToString)
		Catch ex As Exception
			result.Append("Error while evaluating .Net Version: " & ex.ToString)
		End Try
		Return result
	End Function

	Private Shared Function GetDotNetPath() As String
		Dim result As String
		Dim wd As String = Environment.GetFolderPath(System.Environment.SpecialFolder.Windows)
		result = Path.Combine(wd, "Microsoft.NET")
		result = Path.Combine(result, "Framework")
		Return result
	End Function

	Private Shared Function GetDotNet64Path() As String
		' Yields the sibling "Framework64" folder under Windows\Microsoft.NET.
		Return GetDotNetPath() & "64"
	End Function

	Private Shared Sub AddCurrentSystemInfo(ByVal s As StringBuilder)
		s.AppendLine("Current System Infos:")
		' Unlike CreateSystemInfo, these values are read at crash time, when current memory and
		' culture are relevant.
		s.AppendLine("Total Memory Available (physical): " & (My.Computer.Info.AvailablePhysicalMemory / 1024 / 1024).ToString("F4", CultureInfo.InvariantCulture) & " MB")
		s.AppendLine("Total Memory Available (virtual): " & (My.Computer.Info.AvailableVirtualMemory / 1024 / 1024).ToString("F4", CultureInfo.InvariantCulture) & " MB")
		s.AppendLine("Memory Working Set: " & (My.Application.Info.WorkingSet / 1024 / 1024).ToString("F4", CultureInfo.InvariantCulture) & " MB")
		s.AppendLine("Total Memory (GC): " & (GC.GetTotalMemory(False) / 1024 / 1024).ToString("F4", CultureInfo.InvariantCulture) & " MB")
		s.AppendLine("Current Culture: " & CultureInfo.CurrentCulture.EnglishName)
	End Sub

	Private Shared Sub AddLoadedAssemblies(ByVal s As StringBuilder)
		s.AppendLine("Loaded Assemblies: ")
		For Each assembly In AppDomain.CurrentDomain.GetAssemblies
			s.AppendLine(assembly.FullName)
		Next
	End Sub

	''' <summary>
	''' Writes the exception, then recurses through the InnerException chain, one "Inner Exception:"
	''' block per level.
	''' </summary>
	Private Shared Sub AddException(ByVal s As StringBuilder, ByVal ex As Exception)
		s.AppendLine("Exception:")
		OutputException(s, ex)
		AddInnerException(s, ex.InnerException)
	End Sub

	Private Shared Sub OutputException(ByVal s As StringBuilder, ByVal ex As Exception)
		s.Append(ex.GetType().ToString())
		s.Append(": ")
		s.AppendLine(ex.Message)
		If ex.Source IsNot Nothing Then
			s.AppendLine()
			s.AppendLine(ex.Source)
		End If
		If ex.TargetSite IsNot Nothing Then
			s.AppendLine(ex.TargetSite.ToString())
		End If
		If ex.StackTrace IsNot Nothing Then
			s.AppendLine(ex.StackTrace)
		End If
	End Sub

	''' <summary>
	''' Stops at the first InnerException that is Nothing.
	''' </summary>
	Private Shared Sub AddInnerException(ByVal s As StringBuilder, ByVal ex As Exception)
		If ex IsNot Nothing Then
			s.AppendLine("Inner Exception:")
			OutputException(s, ex)
			AddInnerException(s, ex.InnerException)
		End If
	End Sub

	''' <summary>
	''' Appends the contents of a section prepared by InitAsync.
	''' </summary>
	Private Shared Sub AddInitInfo(ByVal s As StringBuilder, ByVal stringBuilder As StringBuilder)
		s.Append(stringBuilder)
	End Sub

	Private Shared Function AddLog() As Collection(Of String)
		Return GetNLogTargetFileNames()
	End Function

	''' <summary>
	''' Returns an empty collection when NLog has no configuration.
	''' </summary>
	Private Shared Function GetNLogTargetFileNames() As Collection(Of String)
		Dim result As New Collection(Of String)()
		Dim configuration As LoggingConfiguration = LogManager.Configuration
		If configuration IsNot Nothing Then
			Dim Targets As ReadOnlyCollection(Of Target) = configuration.AllTargets

			Dim t As Target
			For Each t In Targets
				' process only FileTargtets
				If t.GetType() Is GetType(FileTarget) Then
					Dim fileTarget As FileTarget = TryCast(t, FileTarget)
					result.Add(GetRealNLogFilename(fileTarget.FileName.ToString()))
				End If
			Next
		End If
		Return result
	End Function

	Private Shared Sub AddLogFilePath(ByVal s As StringBuilder)
		Dim configuration As LoggingConfiguration = LogManager.Configuration
		s.AppendLine("NLog Logging Targets:")
		If configuration Is Nothing Then
			s.AppendLine("No Nlog configuration available.")
			Return
		End If
		Dim Targets As ReadOnlyCollection(Of Target) = configuration.AllTargets


		For Each t As Target In Targets
			LogTargetHandling(s, t)
		Next
	End Sub

	''' <summary>
	''' File targets add two indented lines: the raw FileName layout, then in parentheses the name
	''' it evaluates to.
	''' </summary>
	Private Shared Sub LogTargetHandling(ByVal s As StringBuilder, ByVal t As Target)
		s.Append(t.GetType().ToString() & " - " & t.Name)
		' process only FileTargtets
		If t.GetType() Is GetType(FileTarget) Then
			Dim fileTarget As FileTarget = CType(t, FileTarget)
			s.Append(String.Format(CultureInfo.InvariantCulture, ": " & vbCrLf & vbTab & " {0} " & vbCrLf & vbTab & " ({1})", fileTarget.FileName, GetRealNLogFilename(fileTarget.FileName.ToString())) & vbCrLf)
		Else
			s.AppendLine()
		End If
	End Sub

	''' <summary>
	''' Evaluates the NLog layout to a concrete path, turns forward slashes into the platform
	''' separator and strips surrounding single quotes.
	''' </summary>
	Private Shared Function GetRealNLogFilename(ByVal fileName As String) As String
		Dim result = SimpleLayout.Evaluate(fileName)
		result = result.Replace("/", Path.DirectorySeparatorChar)
		result = result.Trim("'"c)
		result = result.Insert(2, "\")
		Return result
	End Function

	Private Sub AddApplicationSettings(ByVal s As StringBuilder)
		s.AppendLine("Application Settings:")
		If _settings Is Nothing Then
			s.AppendLine("No settings provided.")
			Return
		End If

		' One line per setting value loaded in the given settings object.
		For Each settingValue As SettingsPropertyValue In _settings.PropertyValues
			OutputOneSetting(s, settingValue)
		Next
	End Sub

	''' <summary>
	''' Writes name, current value and serialized value; values implementing IList get one indented
	''' line per item, then the serialized value.
	''' </summary>
	Private Shared Sub OutputOneSetting(ByVal s As StringBuilder, ByVal settingValue As SettingsPropertyValue)
		s.Append(settingValue.Name)
		s.Append(" - ")
		Dim l = settingValue.PropertyValue
		If (l.GetType.GetInterfaces.Contains(GetType(IList))) Then
			s.AppendLine()
			For Each j In CType(l, IList)
				s.Append("    ")
				s.Append(j.ToString)
				s.AppendLine()
			Next
			s.Append("    ")
			s.Append(settingValue.SerializedValue.ToString())
		Else
			s.Append(l.ToString)
			s.Append(" - ")
			s.Append(settingValue.SerializedValue.ToString())
		End If
		s.AppendLine()
	End Sub
#Region "Build XMLView"
	''' <summary>
	''' The same sections as the text report, each in its own element under CrashMessage/Content,
	''' plus a header with the exception message and the first inner message.
	''' </summary>
	Private Function BuildXMLView(ByVal ex As Exception) As XDocument
		Dim ns As XNamespace = XNamespace.Get("")
		Dim crashMessageName As XName = ns.GetName("CrashMessage")
		Dim headerName As XName = ns.GetName("Header")
		Dim messageName As XName = ns.GetName("Message")
		Dim innerMessageName As XName = ns.GetName("InnerMessage")
		Dim contentName As XName = ns.GetName("Content")
		Dim exceptionName As XName = ns.GetName("Exception")
		Dim loadedAssembliesName As XName = ns.GetName("LoadedAssemblies")
		Dim initInfoName As XName = ns.GetName("InitInfo")
		Dim referencedAssemblies As XName = ns.GetName("ReferencedAssemblies")
		Dim dotNetVersion As XName = ns.GetName("DotNetVersion")
		Dim systemInfo As XName = ns.GetName("SystemInfo")
		Dim applicationInfo As XName = ns.GetName("ApplicationInfo")
		Dim loggingInfo As XName = ns.GetName("Logging")
		Dim logFilePath As XName = ns.GetName("LogFilePath")
		Dim sException As New StringBuilder, sLoadedAssemblies As New StringBuilder, sReferencedAssemblies As New StringBuilder, sDotNetVersion As New StringBuilder, sGeneralSystem As New StringBuilder, sApplication As New StringBuilder, sLogFilePath As New StringBuilder

		AddException(sException, ex)
		AddLoadedAssemblies(sLoadedAssemblies)
		AddInitInfo(sReferencedAssemblies, _initResult.ReferencedAssemblies)
		AddInitInfo(sGeneralSystem, _initResult.GeneralSystem)
		AddInitInfo(sDotNetVersion, _initResult.DotNetVersion)
		AddApplicationSettings(sApplication)
		AddLogFilePath(sLogFilePath)

		Dim message As String = ""
		If ex IsNot Nothing Then
			message = ex.Message
		End If

		Dim innerMessage As String = ""
		If ex.InnerException IsNot Nothing Then
			innerMessage = ex.InnerException.Message
		End If

		Dim result As New XDocument(New XDeclaration("1.0", "utf-8", "yes"))
		result.Add(New XElement(crashMessageName, New XElement(headerName, New XElement(messageName, message), New XElement(innerMessageName, innerMessage)), New XElement(contentName, New XElement(exceptionName, sException), New XElement(loadedAssembliesName, sLoadedAssemblies), New XElement(initInfoName, New XElement(referencedAssemblies, sReferencedAssemblies), New XElement(dotNetVersion, sDotNetVersion)), New XElement(systemInfo, sGeneralSystem), New XElement(applicationInfo, sApplication), New XElement(loggingInfo, New XElement(logFilePath, sLogFilePath)))))
		Return result
	End Function
#End Region
End Class

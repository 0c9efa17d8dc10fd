' STAND-IN for the installer host (installutil): Mono's installutil hands no /Name=Value
' parameters to the installers and gives them no context. This host loads each assembly named on
' the command line, creates every installer class marked RunInstaller(True), gives it a context
' with the parameters, and runs Install and then Commit, as an installation does. The context
' logs to the console.
Imports System.Configuration.Install
Imports System.Reflection

Module Program
    Function Main(ByVal args As String()) As Integer
        Dim parameters As New List(Of String)
        Dim assemblies As New List(Of String)
        For Each arg In args
            If (arg.StartsWith("/") OrElse arg.StartsWith("-")) AndAlso Not IO.File.Exists(arg) Then
                parameters.Add(arg.Substring(1))
            Else
                assemblies.Add(arg)
            End If
        Next
        If assemblies.Count = 0 Then
            Console.WriteLine("Usage: InstallUtil [/Name=Value ...] assembly ...")
            Return 1
        End If

        For Each path In assemblies
            For Each type In Assembly.LoadFrom(path).GetTypes()
                Dim runInstaller = CType(System.Attribute.GetCustomAttribute(type, GetType(ComponentModel.RunInstallerAttribute)), ComponentModel.RunInstallerAttribute)
                If type.IsSubclassOf(GetType(Installer)) AndAlso runInstaller IsNot Nothing AndAlso runInstaller.RunInstaller Then
                    Dim installer = CType(Activator.CreateInstance(type), Installer)
                    installer.Context = CreateContext(parameters)
                    Dim state As New Hashtable()
                    installer.Install(state)
                    installer.Commit(state)
                End If
            Next
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Each Name=Value goes into the parameters as given (Mono's own parsing lowercases values);
    ''' a bare name counts as "true".
    ''' </summary>
    Private Function CreateContext(ByVal parameters As IEnumerable(Of String)) As InstallContext
        Dim context As New InstallContext(Nothing, {"LogToConsole=true"})
        For Each parameter In parameters
            Dim equals = parameter.IndexOf("="c)
            If equals < 0 Then
                context.Parameters(parameter) = "true"
            Else
                context.Parameters(parameter.Substring(0, equals)) = parameter.Substring(equals + 1)
            End If
        Next
        Return context
    End Function
End Module

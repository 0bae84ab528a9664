' Plain stand-in for installutil (System.Configuration.Install.ManagedInstallerClass), for 001 only.
' It reads the service name from the executable's installers and records or removes the service.
Imports System.ComponentModel
Imports System.Reflection
Imports System.ServiceProcess

Namespace System.Configuration.Install

    Public NotInheritable Class ManagedInstallerClass

        ''' <summary>args: the executable's path, preceded by "/u" to uninstall. Progress goes to Console.Out.</summary>
        Public Shared Sub InstallHelper(args As String())
            Dim uninstall As Boolean = args.Any(Function(a) a.Equals("/u", StringComparison.OrdinalIgnoreCase))
            Dim exePath As String = IO.Path.GetFullPath(args.Last())
            If Not IO.File.Exists(exePath) Then Throw New IO.FileNotFoundException("File not found: " & exePath, exePath)
            Dim records = ServiceController.ReadRecords()
            For Each name As String In ServiceNames(exePath)
                records.RemoveAll(Function(r) r(0) = name)
                If uninstall Then
                    Console.WriteLine("Removing service {0}...", name)
                    Console.WriteLine("Service {0} was successfully removed.", name)
                Else
                    records.Add({name, exePath})
                    Console.WriteLine("Installing service {0}...", name)
                    Console.WriteLine("Service {0} has been successfully installed.", name)
                End If
            Next
            ServiceController.WriteRecords(records)
        End Sub

        ''' <summary>The ServiceName of every service installer of the RunInstaller(True) classes in the file.</summary>
        Private Shared Function ServiceNames(exePath As String) As List(Of String)
            Dim names As New List(Of String)
            For Each t As Type In Assembly.LoadFrom(exePath).GetTypes()
                Dim ra = t.GetCustomAttributes(GetType(RunInstallerAttribute), False)
                If ra.Length = 0 OrElse Not DirectCast(ra(0), RunInstallerAttribute).RunInstaller Then Continue For
                For Each inst As Object In Activator.CreateInstance(t).Installers
                    Dim p As PropertyInfo = inst.GetType().GetProperty("ServiceName")
                    If p IsNot Nothing Then names.Add(CStr(p.GetValue(inst)))
                Next
            Next
            Return names
        End Function

    End Class

End Namespace

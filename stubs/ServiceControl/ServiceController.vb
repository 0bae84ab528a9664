' Plain stand-in for the Windows Service Control Manager (System.ServiceProcess.ServiceController), for 001 only.
' Mono does not implement the real one. Installed services are recorded in a file; a service runs under
' mono-service, whose lock file holds its process id.
Imports System.IO

Namespace System.ServiceProcess

    Public Enum ServiceControllerStatus
        Stopped = 1
        StartPending = 2
        StopPending = 3
        Running = 4
        ContinuePending = 5
        PausePending = 6
        Paused = 7
    End Enum

    Public Class ServiceController
        Implements IDisposable

        ''' <summary>Folder of the service records (services.txt: one "name|exe path" a line) and lock files.</summary>
        Friend Shared ReadOnly Property Folder As String
            Get
                Dim f As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "ServiceControl")
                Directory.CreateDirectory(f)
                Return f
            End Get
        End Property

        Friend Shared ReadOnly Property RecordFile As String
            Get
                Return Path.Combine(Folder, "services.txt")
            End Get
        End Property

        Friend Shared Function ReadRecords() As List(Of String())
            If Not File.Exists(RecordFile) Then Return New List(Of String())
            Return File.ReadAllLines(RecordFile).Where(Function(l) l.Contains("|")).Select(Function(l) l.Split("|"c)).ToList()
        End Function

        Friend Shared Sub WriteRecords(records As IEnumerable(Of String()))
            File.WriteAllLines(RecordFile, records.Select(Function(r) String.Join("|", r)).ToArray())
        End Sub

        Public Shared Function GetServices() As ServiceController()
            Return ReadRecords().Select(Function(r) New ServiceController(r(0), r(1))).ToArray()
        End Function

        Private ReadOnly mExePath As String

        ''' <summary>
        ''' Private in this stub, so instances come only from GetServices. The real
        ''' ServiceController also has public constructors that take a service name.
        ''' </summary>
        Private Sub New(name As String, exePath As String)
            ServiceName = name
            mExePath = exePath
        End Sub

        Public ReadOnly Property ServiceName As String

        Private ReadOnly Property LockFile As String
            Get
                Return Path.Combine(Folder, ServiceName & ".lock")
            End Get
        End Property

        Private Function RunningPid() As Integer
            Dim pid As Integer
            If File.Exists(LockFile) AndAlso Integer.TryParse(File.ReadAllText(LockFile).Trim(), pid) AndAlso Directory.Exists("/proc/" & pid) Then Return pid
            Return 0
        End Function

        Public ReadOnly Property Status As ServiceControllerStatus
            Get
                ' This stub reports only Running or Stopped, depending on whether the lock file
                ' names a live process. The real ServiceController can also report the pending and
                ' paused states.
                Return If(RunningPid() <> 0, ServiceControllerStatus.Running, ServiceControllerStatus.Stopped)
            End Get
        End Property

        Public Sub Start()
            If RunningPid() <> 0 Then Throw New InvalidOperationException("Service " & ServiceName & " is already running.")
            If File.Exists(LockFile) Then File.Delete(LockFile)
            Dim psi As New Diagnostics.ProcessStartInfo("mono-service", "-l:""" & LockFile & """ """ & mExePath & """") With {
                .UseShellExecute = False, .WorkingDirectory = Path.GetDirectoryName(mExePath)}
            psi.EnvironmentVariables("MONO_IOMAP") = "all"
            Diagnostics.Process.Start(psi)
            ' Like the real manager, return once the service has taken its lock (started).
            For i As Integer = 1 To 100
                If RunningPid() <> 0 Then Exit For
                Threading.Thread.Sleep(100)
            Next
        End Sub

        Public Sub [Stop]()
            Dim pid As Integer = RunningPid()
            If pid = 0 Then Throw New InvalidOperationException("Service " & ServiceName & " is not running.")
            Diagnostics.Process.Start("kill", "-TERM " & pid).WaitForExit()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace

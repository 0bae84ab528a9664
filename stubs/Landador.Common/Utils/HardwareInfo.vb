' Working replacement for the maker's Landador.Common library (machine identity), written from its callers.
Imports System.IO

Namespace Utils

    Public NotInheritable Class HardwareInfo

        ''' <summary>Machine class; stored in a nibble of the installation code (values 0..5).</summary>
        Public Enum Platforms
            PC = 0
            PocketPC = 1
            Smartphone = 2
            WindowsCE = 3
            Embedded = 4
            Other = 5
        End Enum

        ''' <summary>Desktop and server systems (Windows NT, Unix) are PCs.</summary>
        Public Shared Function GetComputerType() As Platforms
            Select Case Environment.OSVersion.Platform
                Case PlatformID.Win32NT, PlatformID.Unix, PlatformID.MacOSX
                    Return Platforms.PC
                Case PlatformID.WinCE
                    Return Platforms.WindowsCE
                Case Else
                    Return Platforms.Other
            End Select
        End Function

        ''' <summary>
        ''' A stable identity of the system disk: the serial of the first disk that reports one
        ''' (/sys/block/*/device/serial or */serial), else the /dev/disk/by-id name, else the machine id.
        ''' </summary>
        Public Shared Function GetHDSerialNumber2() As String
            Try
                If Directory.Exists("/sys/block") Then
                    For Each d As String In Directory.GetDirectories("/sys/block").OrderBy(Function(x) x, StringComparer.Ordinal)
                        Dim n As String = Path.GetFileName(d)
                        If n.StartsWith("loop") OrElse n.StartsWith("ram") OrElse n.StartsWith("zram") Then Continue For
                        For Each f As String In {Path.Combine(d, "device", "serial"), Path.Combine(d, "serial")}
                            Dim s As String = ReadFirstLine(f)
                            If s <> String.Empty Then Return s
                        Next
                    Next
                End If
                If Directory.Exists("/dev/disk/by-id") Then
                    Dim id As String = Directory.GetFileSystemEntries("/dev/disk/by-id").Select(Function(x) Path.GetFileName(x)).
                        Where(Function(x) Not x.Contains("-part") AndAlso Not x.StartsWith("dm-") AndAlso Not x.StartsWith("wwn-")).
                        OrderBy(Function(x) x, StringComparer.Ordinal).FirstOrDefault()
                    If Not String.IsNullOrEmpty(id) Then Return id
                End If
            Catch ex As Exception
            End Try
            Dim m As String = ReadFirstLine("/etc/machine-id")
            If m = String.Empty Then m = ReadFirstLine("/var/lib/dbus/machine-id")
            Return If(m = String.Empty, Environment.MachineName, m)
        End Function

        ''' <summary>CPU identity from /proc/cpuinfo (serial if given, else vendor, family, model, stepping).</summary>
        Public Shared Function GetCpuID() As String
            Dim values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Try
                For Each l As String In File.ReadLines("/proc/cpuinfo")
                    Dim i As Integer = l.IndexOf(":"c)
                    If i > 0 Then
                        Dim k As String = l.Substring(0, i).Trim()
                        If Not values.ContainsKey(k) Then values(k) = l.Substring(i + 1).Trim()
                    End If
                Next
            Catch ex As Exception
            End Try
            If values.ContainsKey("Serial") Then Return values("Serial")
            Dim parts As String() = {"vendor_id", "cpu family", "model", "stepping", "CPU implementer", "CPU part", "CPU variant", "CPU revision"}.
                Where(Function(k) values.ContainsKey(k)).Select(Function(k) values(k)).ToArray()
            Return If(parts.Length > 0, String.Join("-", parts), Environment.ProcessorCount & "-" & Environment.Is64BitOperatingSystem)
        End Function

        Private Shared Function ReadFirstLine(f As String) As String
            Try
                If File.Exists(f) Then Return If(File.ReadLines(f).FirstOrDefault(), String.Empty).Trim()
            Catch ex As Exception
            End Try
            Return String.Empty
        End Function

    End Class

End Namespace

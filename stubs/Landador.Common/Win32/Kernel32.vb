' Plain stand-in for the Windows kernel32 console functions: they are called only on Windows, elsewhere nothing happens.
Imports System.Runtime.InteropServices

Namespace Win32

    Public NotInheritable Class Kernel32

        <DllImport("kernel32.dll", EntryPoint:="AllocConsole")>
        Private Shared Function NativeAllocConsole() As Boolean
        End Function

        <DllImport("kernel32.dll", EntryPoint:="FreeConsole")>
        Private Shared Function NativeFreeConsole() As Boolean
        End Function

        Private Shared ReadOnly IsWindows As Boolean = Environment.OSVersion.Platform = PlatformID.Win32NT

        ''' <summary>Opens a console window for a GUI program (Windows); the console is already there elsewhere.</summary>
        Public Shared Function AllocConsole() As Boolean
            Return If(IsWindows, NativeAllocConsole(), True)
        End Function

        Public Shared Function FreeConsole() As Boolean
            Return If(IsWindows, NativeFreeConsole(), True)
        End Function

    End Class

End Namespace

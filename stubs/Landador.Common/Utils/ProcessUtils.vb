' Working replacement for the maker's Landador.Common library (process helpers), written from its callers.
Namespace Utils

    Public NotInheritable Class ProcessUtils

        ''' <summary>Releases unused managed memory of this process.</summary>
        Public Shared Sub CleanMemoryOfCurrentProcess()
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
        End Sub

    End Class

End Namespace

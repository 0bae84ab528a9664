' Working replacement for the maker's Landador.Common library (user rights), written from its callers.
Imports System.Security.Principal

Namespace Utils

    Public NotInheritable Class UserUtils

        ''' <summary>True when the current process runs with administrator rights (root under Mono).</summary>
        Public Shared Function IsAdministrator() As Boolean
            Try
                Using id As WindowsIdentity = WindowsIdentity.GetCurrent()
                    Return New WindowsPrincipal(id).IsInRole(WindowsBuiltInRole.Administrator)
                End Using
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

End Namespace

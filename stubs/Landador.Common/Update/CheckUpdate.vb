' Plain stand-in for the maker's licence/update server: it always answers "not valid" and never opens a connection.
Imports System.Threading
Imports System.Threading.Tasks
Imports Landador.Enumerators

Namespace Update

    Public NotInheritable Class CheckUpdate

        ''' <summary>Online licence check: always False.</summary>
        Public Shared Function Check(app As eApplication, password As String) As Task(Of Boolean)
            Return Task.FromResult(False)
        End Function

        ''' <summary>Update dialog: tells that no update service is reachable.</summary>
        Public Shared Sub ShowUpdateForm(appId As Integer, owner As IWin32Window)
            Dim it As Boolean = Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName = "it"
            MessageBox.Show(owner, If(it, "Nessun servizio di aggiornamento raggiungibile.", "No update service is reachable."),
                            If(it, "Aggiornamenti", "Updates"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

    End Class

End Namespace

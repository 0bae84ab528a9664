' Plain stand-in for the Windows HTML Help viewer (no CHM viewer exists here).
Imports System.Threading

Namespace Configurazione

    ''' <summary>Records (Trace) and shows which help file and topic were asked for.</summary>
    Public Class HTMLHelp

        Private ReadOnly mFile As String

        ''' <summary>chmFile: help file name relative to the program folder.</summary>
        Public Sub New(chmFile As String)
            mFile = IO.Path.Combine(App.Directory, chmFile)
        End Sub

        Public Sub Chiudi()
            Trace.WriteLine("HTMLHelp: close " & mFile)
        End Sub

        Public Sub VisualizzaTopic(topic As String, x As Object)
            Trace.WriteLine("HTMLHelp: " & mFile & " :: " & topic)
            Dim it As Boolean = Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName = "it"
            MessageBox.Show(If(it, "Visualizzatore della guida non disponibile.", "Help viewer not available.") & vbCrLf &
                            "File: " & mFile & vbCrLf & If(it, "Argomento: ", "Topic: ") & topic,
                            If(it, "Guida", "Help"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

    End Class

End Namespace

Imports Microsoft.VisualBasic.ApplicationServices

Namespace My

    ''' <summary>
    ''' The application that modMain.Main runs: settings, language, form and loggers come from
    ''' modMain.Init, and its form is the main form.
    ''' </summary>
    Friend Class MyApp
        Inherits WindowsFormsApplicationBase

        Protected Overrides Sub OnCreateMainForm()
            modMain.Init()
            Me.MainForm = modMain.FormMain
        End Sub

    End Class

End Namespace

Imports Microsoft.VisualBasic.ApplicationServices

Namespace My

    ''' <summary>
    ''' The desktop application that modMain.Main runs: LandadorApplication.Init builds settings,
    ''' window, log and licence, and its window is the main form.
    ''' </summary>
    Friend Class MyApp
        Inherits WindowsFormsApplicationBase

        Protected Overrides Sub OnCreateMainForm()
            modMain.LandadorApplication.Init(True, True)
            Me.MainForm = modMain.LandadorApplication.FormMain
        End Sub

    End Class

End Namespace

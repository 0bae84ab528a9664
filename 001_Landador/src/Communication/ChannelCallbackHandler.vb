Imports Landador.McLog

Namespace Communication

    ''' <summary>
    ''' Receives the service's callbacks and applies them to the main form on its own thread.
    ''' </summary>
    Public Class ChannelCallbackHandler
        Implements IServiceChannelCallback

        Public Sub ShutdownRequest() Implements IServiceChannelCallback.ShutdownRequest
            ' When called from another thread, the channel stops after this callback has returned.
            onForm(Sub() FormMain.stopClientChannel())
        End Sub

        Public Sub ApplicationStatusChange(ByVal isStarted As Boolean, ByVal impLog As ImpostazioniLog) Implements IServiceChannelCallback.ApplicationStatusChange
            onForm(Sub()
                       ' A Nothing impLog keeps the current logger settings; only isStarted is
                       ' applied.
                       If impLog IsNot Nothing Then ApplicationLogger.Impostazioni = impLog
                       ApplicationIsStarted = isStarted
                   End Sub)
        End Sub

        Public Sub SendSettings(ByVal serviceSetting As ServiceSettings) Implements IServiceChannelCallback.SendSettings
            onForm(Sub() FormMain.ServiceSetting = serviceSetting)
        End Sub

        Public Sub SendLog(ByVal str As String, ByVal tipo As TipoLog) Implements IServiceChannelCallback.SendLog
            onForm(Sub() ApplicationLogger.Write(str, tipo, True))
        End Sub

        ''' <summary>
        ''' Runs action on the thread that owns FormMain. From another thread it is queued with
        ''' BeginInvoke and this call returns without waiting. On the form's thread it runs inline.
        ''' Every callback goes through here, so FormMain and the logger are touched only on their
        ''' thread.
        ''' </summary>
        Private Shared Sub onForm(ByVal action As Action)
            If FormMain.InvokeRequired Then
                FormMain.BeginInvoke(action)
            Else
                action()
            End If
        End Sub

    End Class

End Namespace

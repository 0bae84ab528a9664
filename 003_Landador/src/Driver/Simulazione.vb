Imports System.Timers
Imports System.ComponentModel
Imports Landador.Modbus

Namespace Driver

    ''' <summary>
    ''' Runs the simulation loop: roughly every 500 ms each slave's SimulationUpdate is called,
    ''' queued to the thread of FormMain.
    ''' </summary>
    Friend Class Simulazione

        Private Const MsTimerPolling As Double = 500

        Private ReadOnly mLandadorApplication As LandadorApplication

        Private WithEvents tmrPolling As System.Timers.Timer

        Private ReadOnly mTarget As ISynchronizeInvoke

        Public Sub New(ByVal ma As LandadorApplication)
            tmrPolling = New System.Timers.Timer(MsTimerPolling)
            mLandadorApplication = ma
            mTarget = ma.FormMain
        End Sub

        Private Sub tmrPolling_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrPolling.Elapsed
            polling()
        End Sub

        Private Sub initTimers()
            'Attach form as object that will handle asyncrhonious events.
            'note:
            'tmrPolling is attached to the Windows UI thread. This makes the task thread safe. The tmrPolling_Elapsed handler call, will
            'be queued to the UI Thread.
            If (tmrPolling.SynchronizingObject Is Nothing) Then
                tmrPolling.SynchronizingObject = mTarget
            End If
            ' AutoReset off: polling restarts the timer only after all slaves are updated, so
            ' ticks never overlap even if an update takes longer than the interval.
            tmrPolling.AutoReset = False
        End Sub

        Private Sub polling()
            tmrPolling.Stop()
            For Each slave As ModbusSlave In mLandadorApplication.Progetto.Slaves
                slave.SimulationUpdate()
            Next
            'Ripeti.
            tmrPolling.Start()
        End Sub

        Public Sub StartSimulation()
            initTimers()
            ' The first update runs at once on the calling thread instead of after one interval.
            polling() 'Lancio subito la prima chiamata.
        End Sub

        Public Sub StopSimulation()
            tmrPolling.Stop()
        End Sub

    End Class

End Namespace

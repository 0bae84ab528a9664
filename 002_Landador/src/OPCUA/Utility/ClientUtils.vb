Imports Microsoft.Extensions.Logging
Imports Opc.Ua

Namespace OPCUA.Utility
    ''' <summary>
    ''' Shared helpers of the OPC UA code: the logger that carries the server's trace to the program's log.
    ''' </summary>
    Public NotInheritable Class ClientUtils
        Private Shared ReadOnly sLogger As New McLogLogger()
        Private Shared ReadOnly sTelemetry As New LoggerTelemetry(sLogger)

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Logger As McLogLogger
            Get
                Return sLogger
            End Get
        End Property

        ''' <summary>Telemetry context handed to the SDK helpers; it carries the same logger.</summary>
        Public Shared ReadOnly Property Telemetry As ITelemetryContext
            Get
                Return sTelemetry
            End Get
        End Property

        Private Class LoggerTelemetry
            Implements ITelemetryContext
            Public ReadOnly Logger As ILogger
            Public Sub New(logger As ILogger)
                Me.Logger = logger
            End Sub
        End Class
    End Class

    ''' <summary>
    ''' An ILogger that writes to the McLog.Log set by SetMcLog. Until a log is set (or after it is set to Nothing)
    ''' every call is accepted and dropped.
    ''' </summary>
    Public Class McLogLogger
        Implements ILogger

        Private mLog As McLog.Log

        Public Sub SetMcLog(log As McLog.Log)
            mLog = log
        End Sub

        ''' <summary>Writes String.Format(format, args) with the given log type.</summary>
        Public Sub Trace(type As McLog.TipoLog, format As String, ParamArray args As Object())
            Dim log = mLog
            If log Is Nothing Then Return
            log.Write(If(args Is Nothing OrElse args.Length = 0, format, String.Format(format, args)), type, True)
        End Sub

        ''' <summary>Writes the message followed by the exception's message as an exception entry.</summary>
        Public Sub Trace(ex As Exception, message As String)
            Dim log = mLog
            If log Is Nothing Then Return
            log.WriteException(If(ex Is Nothing, message, message & ": " & ex.Message), True)
        End Sub

        Public Sub Log(Of TState)(logLevel As LogLevel, eventId As EventId, state As TState, exception As Exception, formatter As Func(Of TState, Exception, String)) Implements ILogger.Log
            Dim log = mLog
            If log Is Nothing OrElse logLevel = LogLevel.None Then Return
            Dim text = If(formatter Is Nothing, Convert.ToString(state), formatter(state, exception))
            If exception IsNot Nothing Then text &= ": " & exception.Message
            Select Case logLevel
                Case LogLevel.Trace, LogLevel.Debug
                    log.WriteTrace(text, True)
                Case LogLevel.Information, LogLevel.Warning
                    log.WriteInfo(text, True)
                Case Else
                    If exception IsNot Nothing Then log.WriteException(text, True) Else log.WriteError(text, True)
            End Select
        End Sub

        Public Function IsEnabled(logLevel As LogLevel) As Boolean Implements ILogger.IsEnabled
            Return mLog IsNot Nothing AndAlso logLevel <> LogLevel.None
        End Function

        Public Function BeginScope(Of TState)(state As TState) As IDisposable Implements ILogger.BeginScope
            Return Nothing
        End Function
    End Class
End Namespace

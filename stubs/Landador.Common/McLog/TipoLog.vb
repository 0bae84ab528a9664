' Working replacement for the maker's McLog library, written from its callers.
Namespace McLog

    ''' <summary>Kind of a log entry (also sent over WCF by the service's SendLog callback).</summary>
    Public Enum TipoLog
        Informazioni
        Errore
        Eccezione
        Trace
        Avviso
    End Enum

    ''' <summary>Receiver of every entry shown by a Log (the service forwards them to the manager).</summary>
    Public Delegate Sub SendLogCallback(str As String, tipo As TipoLog)

End Namespace

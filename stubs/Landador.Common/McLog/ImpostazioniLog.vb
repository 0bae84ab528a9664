' Working replacement for the maker's McLog library, written from its callers.
' Plain public classes with read/write properties: XmlSerializer (settings files) and
' DataContractSerializer (WCF operations SetAppSettings/ApplicationStatusChange) both handle them.
Namespace McLog

    ''' <summary>Settings of a Log: what goes to the file and what is shown in the control.</summary>
    Public Class ImpostazioniLog
        Public Property OpzioniLogFile As New OpzioniLog
        Public Property OpzioniLogVideo As New OpzioniLog With {.Massimo = 1000}
    End Class

    ''' <summary>Filter of one log destination.</summary>
    Public Class OpzioniLog
        Public Property Abilitato As Boolean = True
        Public Property Informazioni As Boolean = True
        Public Property Errori As Boolean = True
        Public Property Eccezioni As Boolean = True
        Public Property Trace As Boolean
        ''' <summary>File: maximum size in KB before it is moved to .old; control: maximum rows. 0 = no limit.</summary>
        Public Property Massimo As Integer = 1024

        Friend Function Accetta(tipo As TipoLog) As Boolean
            If Not Abilitato Then Return False
            Select Case tipo
                Case TipoLog.Errore : Return Errori
                Case TipoLog.Eccezione : Return Eccezioni
                Case TipoLog.Trace : Return Trace
                Case Else : Return Informazioni
            End Select
        End Function
    End Class

End Namespace

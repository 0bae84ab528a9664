' Working replacement for the maker's McLog library, written from its callers.
Namespace McLog

    ''' <summary>A control (implementations derive from Control) that shows the entries of a Log.</summary>
    Public Interface ILogControl
        Property Log As Log
        Property ColumnsWidth As List(Of Integer)
        Property HeaderBackColor As Color
        ''' <summary>Adds one entry; callable from any thread.</summary>
        Sub AddLog(time As DateTime, tipo As TipoLog, msg As String)
    End Interface

End Namespace

' Working replacement for the maker's Landador.Common library (language setting), written from its callers.
Namespace Global.Landador

    ''' <summary>Language of the service/program settings (XML and WCF).</summary>
    Public Enum Languages
        Italiano = 0
        Inglese = 1
    End Enum

End Namespace

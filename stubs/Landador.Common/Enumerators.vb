' Working replacement for the maker's Landador.Common library (product ids), written from its callers.
Namespace Enumerators

    ''' <summary>Product ids (licence and update service).</summary>
    Public Enum eApplication As Short
        MODBUS_SLAVE_UA = 39
    End Enum

End Namespace

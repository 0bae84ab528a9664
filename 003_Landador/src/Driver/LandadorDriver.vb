Imports System.ComponentModel

Namespace Driver

    ''' <summary>
    ''' Interfaccia che implementa la classe che contiene tutti gli oggetti
    ''' </summary>
    Public Interface IParentObject

        ''' <summary>
        ''' Id dell'app
        ''' </summary>
        ''' <remarks>IMPORTANTE: riga necessaria per far funzionare l'interfaccia IDataAccessItem di Matrikon per DDE e OPC</remarks>
        ReadOnly Property ItemID() As String

        ''' <summary>
        ''' newVal is ByRef, so the implementation may replace the value the caller passed in.
        ''' </summary>
        Function WriteVarInternal(ByVal var As VarInternal, ByRef newVal As Object) As Boolean

    End Interface


    ''' <summary>
    ''' Explicit UShort values from 0 to 4. The numbers are part of the type, so keep them when
    ''' adding members.
    ''' </summary>
    Public Enum StatoEnum As UShort

        ''' <summary>
        ''' Driver non avviato.
        ''' </summary>
        Disconnesso = 0

        ''' <summary>
        ''' Driver inizializzato.
        ''' </summary>
        Connesso = 1

        ''' <summary>
        ''' Driver in errore.
        ''' </summary>
        Errore = 2

        ''' <summary>
        ''' Driver indefinito.
        ''' </summary>
        Indefinito = 3

        LastKnowValue = 4

    End Enum

    ''' <summary>
    ''' TYPE_BAD is -1, and the rest count up from 0 in declaration order. That gives BOOLEAN 0, INT
    ''' 1, UINT 2, LONG 3, ULONG 4, REAL 5, DOUBLE 6, LONG64 7, ULONG64 8, arrays 9 to 17 and STRING
    ''' 18. Inserting a member renumbers everything after it.
    ''' </summary>
    Public Enum ProtocolDataType
        ''' <summary>
        ''' Uknow
        ''' </summary>
        TYPE_BAD = -1
        ''' <summary>
        ''' Boolean
        ''' </summary>
        TYPE_BOOLEAN = 0
        ''' <summary>
        ''' Signed 16-bit number
        ''' </summary>
        TYPE_INT
        ''' <summary>
        ''' Unsigned 16-bit number
        ''' </summary>
        TYPE_UINT
        ''' <summary>
        ''' Signed 32-bit number
        ''' </summary>
        TYPE_LONG
        ''' <summary>
        ''' Unsigned 32-bit number
        ''' </summary>
        TYPE_ULONG
        ''' <summary>
        ''' 32-bit floating point number
        ''' </summary>
        TYPE_REAL
        ''' <summary>
        ''' 64-bit floating point number
        ''' </summary>
        TYPE_DOUBLE
        ''' <summary>
        ''' Signed 64-bit number
        ''' </summary>
        TYPE_LONG64
        ''' <summary>
        ''' Unsigned 64-bit number 
        ''' </summary>
        TYPE_ULONG64
        ''' <summary>
        '''  booleans array
        ''' </summary>
        TYPE_ARRAY_BOOLEAN
        ''' <summary>
        '''  Signed 16-bit numbers array
        ''' </summary>
        TYPE_ARRAY_INT
        ''' <summary>
        ''' Unsigned 16-bit numbers array
        ''' </summary>
        TYPE_ARRAY_UINT
        ''' <summary>
        ''' Signed 32-bit numbers array
        ''' </summary>
        TYPE_ARRAY_LONG
        ''' <summary>
        ''' Unsigned 32-bit numbers array
        ''' </summary>
        TYPE_ARRAY_ULONG
        ''' <summary>
        ''' 32-bit floating point numbers array
        ''' </summary>
        TYPE_ARRAY_REAL
        ''' <summary>
        ''' 64-bit floating point numbers array
        ''' </summary>
        TYPE_ARRAY_DOUBLE
        ''' <summary>
        ''' Signed 64-bit numbers array
        ''' </summary>
        TYPE_ARRAY_LONG64
        ''' <summary>
        ''' Unsigned 64-bit numbers array
        ''' </summary>
        TYPE_ARRAY_ULONG64
        ''' <summary>
        ''' String
        ''' </summary>
        TYPE_STRING
    End Enum

    ''' <summary>
    ''' Follows the OPC DA quality bit layout: the status sits in bits 2 to 5 and the quality in
    ''' bits 6 and 7. Bad is 0 and CommFailure is 6 &lt;&lt; 2 = 24.
    ''' </summary>
    Public Enum Quality As Short
        Bad = &H0 << 2
        ConfigurationError = &H1 << 2
        NotConnected = &H2 << 2
        DeviceFailure = &H3 << 2
        SensorFailure = &H4 << 2
        LastKnownValue = &H5 << 2
        CommFailure = &H6 << 2
        OutOfService = &H7 << 2

        ''' <summary>
        ''' Uncertain is 1 &lt;&lt; 6 = 64 and Good is 3 &lt;&lt; 6 = 192. These bits do not overlap
        ''' the status bits above.
        ''' </summary>
        Uncertain = &H1 << 6
        Good = &H3 << 6
    End Enum

    Public Delegate Sub RemoveDynamicItemDelegate(ByVal item As IVariable)
    ''' <summary>
    ''' Takes an item name and returns the variable created for it.
    ''' </summary>
    Public Delegate Function AddDynamicItemDelegate(ByVal item As String) As IVariable


    Public Delegate Sub TagDelegate(ByVal item As IVariable, ByVal quality As Quality)
    ''' <summary>
    ''' Same as TagDelegate, but the caller supplies the timestamp.
    ''' </summary>
    Public Delegate Sub TagWithTimestampDelegate(ByVal item As IVariable, ByVal quality As Quality, ByVal timestamp As DateTime)

    ''' <summary>
    ''' A value exposed to clients, with its writability, data type text and description.
    ''' </summary>
    Public Interface IVariable

        Event Updated(ByVal sender As Object, ByVal e As EventArgs)


        ''' <summary>
        ''' Indica se è scrivibile
        ''' </summary>
        ReadOnly Property IsWritable() As Boolean

        ''' <summary>
        ''' Path of the tag in the OPC UA address space.
        ''' </summary>
        ReadOnly Property ItemID() As String

        ''' <summary>
        ''' Handle of the tag in the OPC UA server; 0 while it has none.
        ''' </summary>
        Property Handle() As Integer

        ''' <summary>
        ''' Valore della variabile.
        ''' </summary>
        ''' <remarks>Il tipodati di questa proprietà è Objecty perchè non viene chiamato il Set di una variabile. Esso è Private e permette di effettuare alre operazoni e notificattioni.</remarks>
        Property Value() As Object

        ''' <summary>
        ''' Effettua la scrittura di un valore ed eventuali notifiche
        ''' </summary>
        Function WriteValue(ByRef newValue As Object) As Boolean

        ReadOnly Property TipoDatiToString() As String

        Property Dynamic() As Boolean

        Property Description() As String

    End Interface

End Namespace

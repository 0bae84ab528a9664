' Working replacement for the maker's Landador.ModbusUI library (its configuration data), written from its callers.
Imports Landador.Modbus
Imports Landador.ModbusUI
Imports Landador.ModbusUI.Risorse

''' <summary>
''' The Modbus UI data: data type definitions and localized constants (memory views, simulation types).
''' It lives in namespace Landador because 003 names it in files that do not import Landador.ModbusUI.
''' </summary>
Public NotInheritable Class ModbusUIConfig

    Private Shared mConfig As ModbusUIConfig
    Private mConstantsLoc As ConstLocDS

    Private Sub New()
        Dim nomi As String() = {"BIT", "BIT(W)", "INT16", "UINT16", "INT32", "UINT32", "REAL", "INT64", "UINT64", "LREAL",
                                "STRING", "STRING_R", "BIT[]", "INT16[]", "UINT16[]", "INT32[]", "UINT32[]", "REAL[]", "INT64[]", "UINT64[]", "LREAL[]"}
        Dim elementi As Integer() = {1, 1, 1, 1, 2, 2, 2, 4, 4, 4, 1, 1, 1, 1, 1, 2, 2, 2, 4, 4, 4}
        For i As Integer = 0 To nomi.Length - 1
            Definition.ElencoTipoDati.AddRow(i, nomi(i), elementi(i))
        Next
        ' bit areas: single bits and bit arrays; register areas: everything else. B_1, the default type
        ' of a new variable, fits every area (in a register: its bit Bit).
        For Each area As DataModel In {DataModel.Coils, DataModel.DiscreteInputs, DataModel.InputRegisters, DataModel.HoldingRegisters}
            Dim registri As Boolean = area >= DataModel.InputRegisters
            For Each t As ModbusSlaveDataType In [Enum].GetValues(GetType(ModbusSlaveDataType))
                Dim bit As Boolean = t = ModbusSlaveDataType.B_1 OrElse t = ModbusSlaveDataType.ArrayBit
                If bit <> registri OrElse t = ModbusSlaveDataType.B_1 Then Definition.TipoDati.AddRow(ModbusUILib.DriverPLC.Custom, area, t)
            Next
        Next
        mConstantsLoc = caricaCostanti()
    End Sub

    ''' <summary>The configuration (created on first use for the current UI culture).</summary>
    Public Shared ReadOnly Property Config As ModbusUIConfig
        Get
            If mConfig Is Nothing Then mConfig = New ModbusUIConfig
            Return mConfig
        End Get
    End Property

    ''' <summary>Reloads the localized constants for the current UI culture.</summary>
    Public Shared Sub UpdateLanguage()
        Config.mConstantsLoc = caricaCostanti()
    End Sub

    Public ReadOnly Property Definition As New DefinitionDS

    Public ReadOnly Property ConstantsLoc As ConstLocDS
        Get
            Return mConstantsLoc
        End Get
    End Property

    ''' <summary>One row per memory view, in ViewsEnum order.</summary>
    Public ReadOnly Property Views As ConstLocDS.ViewsDataTable
        Get
            Return mConstantsLoc.Views
        End Get
    End Property

    ''' <summary>The area type / data type pairs allowed for the driver family plc.</summary>
    Public Function TipoDatiFindByIDTipoPLC(plc As ModbusUILib.DriverPLC) As DefinitionDS.TipoDatiRow()
        Return Definition.TipoDati.Where(Function(r) r.IDTipoPLC = plc).ToArray()
    End Function

    Private Shared Function caricaCostanti() As ConstLocDS
        Dim ds As New ConstLocDS
        Dim views As String() = {Txt("Immagine (esadecimale)", "Image (hexadecimal)"), Txt("Decimale", "Decimal"),
                                 Txt("Decimale con segno", "Signed decimal"), Txt("Binario", "Binary"),
                                 Txt("Float (2 registri)", "Float (2 registers)"), "ASCII"}
        For Each v As ViewsEnum In [Enum].GetValues(GetType(ViewsEnum))
            ds.Views.AddRow(v, views(v))
        Next
        Dim sim As String() = {Txt("Nessuna", "None"), Txt("Rampa", "Ramp"), Txt("Casuale", "Random")}
        For Each s As SimulationType In [Enum].GetValues(GetType(SimulationType))
            ds.SimulationType.AddRow(s, sim(s))
        Next
        Return ds
    End Function

End Class

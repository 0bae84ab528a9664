' Extends the OPC base application with Modbus specifics. It counts the configured variables and
' maps .NET value types onto driver protocol types. It also owns a lazily created simulation,
' which starts after the base application and stops before it. A second class adapts that
' application to the ModbusUI slave-application interface: it forwards project, log, help, driver
' state and modified flag to the wrapped instance and keeps only the main form itself.
Imports System.Xml.Serialization
Imports Landador.Configurazione
Imports Landador.Driver
Imports Landador.McLog


Friend Class LandadorApplication
    Inherits LandadorApplicationOpc

    Private mSimulazione As Driver.Simulazione

    ''' <summary>
    ''' Sums the variables of every memory area of every slave in the project. A project with no
    ''' slaves, or slaves with no areas, yields 0. Example: two slaves with areas of 3, 5 and 4
    ''' variables give 12.
    ''' </summary>
    Public Overrides Function PuntiApp() As Integer
        Dim Cont As Integer

        For Each slave As Modbus.ModbusSlave In Progetto.Slaves
            For Each ma As Modbus.MemoryArea In slave.MemoryAreas
                Cont += ma.Variables.Count
            Next
        Next

        Return Cont
    End Function

    ''' <summary>
    ''' Created on first read with this application as its owner and kept afterwards. XmlIgnore
    ''' keeps it out of any XML serialization of the application.
    ''' </summary>
    <XmlIgnore()> Friend ReadOnly Property Simulazione() As Driver.Simulazione
        Get
            If mSimulazione Is Nothing Then mSimulazione = New Driver.Simulazione(Me)
            Return mSimulazione
        End Get
    End Property

    ''' <summary>
    ''' Reads the property, so the simulation is created here when no window did it before (the
    ''' service path). The base application starts before the simulation, and stopApplication
    ''' undoes them in reverse order.
    ''' </summary>
    Protected Overrides Sub startApplication()
        MyBase.startApplication()
        Simulazione.StartSimulation()
    End Sub

    Protected Overrides Sub stopApplication()
        mSimulazione.StopSimulation()
        MyBase.stopApplication()
    End Sub

    ''' <summary>
    ''' The Modbus UI configuration updates its language only after the base language setup has run.
    ''' </summary>
    Protected Overrides Sub setLanguage()
        MyBase.setLanguage()
        ModbusUIConfig.UpdateLanguage()
    End Sub

    Friend Overrides Sub Init(ByVal isSoftwareLicense As Boolean, ByVal isHardwareLicense As Boolean)
        Call MyBase.Init(isSoftwareLicense, isHardwareLicense)
    End Sub

    ''' <summary>
    ''' Enums are first reduced to their underlying integer type, so an enum declared As UShort maps
    ''' to TYPE_UINT. Types are compared by full name. Anything not listed, such as Byte, Char,
    ''' Decimal or an array, falls back to TYPE_INT, so TYPE_BAD is never returned here.
    ''' </summary>
    Public Overrides Function GetDataType(obj As Object) As Driver.ProtocolDataType
        Dim Type As Type = obj.GetType

        If Type.IsEnum Then Type = Type.GetEnumUnderlyingType

        Select Case Type.FullName
            Case GetType(Boolean).FullName
                Return Driver.ProtocolDataType.TYPE_BOOLEAN
            Case GetType(Int16).FullName
                Return Driver.ProtocolDataType.TYPE_INT
            Case GetType(Int32).FullName
                Return Driver.ProtocolDataType.TYPE_LONG
            Case GetType(Int64).FullName
                Return Driver.ProtocolDataType.TYPE_LONG64
            Case GetType(UInt16).FullName
                Return Driver.ProtocolDataType.TYPE_UINT
            Case GetType(UInt32).FullName
                Return Driver.ProtocolDataType.TYPE_ULONG
            Case GetType(UInt64).FullName
                Return Driver.ProtocolDataType.TYPE_ULONG64
            Case GetType(Single).FullName
                Return Driver.ProtocolDataType.TYPE_REAL
            Case GetType(Double).FullName
                Return Driver.ProtocolDataType.TYPE_DOUBLE
            Case GetType(String).FullName
                Return Driver.ProtocolDataType.TYPE_STRING
            Case Else
                Return Driver.ProtocolDataType.TYPE_INT
        End Select
    End Function

End Class

''' <summary>
''' Adapter handed to the ModbusUI layer. Every member except MainForm and Icon reads or writes the
''' wrapped LandadorApplication, so a Modificato change made through the UI lands on the application
''' itself.
''' </summary>
Friend Class ModbusSlaveApplication
    Implements ModbusUI.IModbusSlaveApplication

    Private mLandadorApplication As Landador.LandadorApplication
    Private mMainForm As ModbusUI.IModbusSlaveForm

    Public Sub New(ByVal landadorApplication As Landador.LandadorApplication)
        mLandadorApplication = landadorApplication
    End Sub

    Public ReadOnly Property DriverAvviato() As Boolean Implements ModbusUI.IModbusSlaveApplication.DriverAvviato
        Get
            Return mLandadorApplication.DriverAvviato
        End Get
    End Property

    Public ReadOnly Property HTMLHelp() As HTMLHelp Implements ModbusUI.IModbusSlaveApplication.HTMLHelp
        Get
            Return mLandadorApplication.HTMLHelp
        End Get
    End Property

    Public ReadOnly Property Logger() As Log Implements ModbusUI.IModbusSlaveApplication.Logger
        Get
            Return mLandadorApplication.Logger
        End Get
    End Property

    ''' <summary>
    ''' The only state this adapter keeps of its own. It stays Nothing until the UI assigns its
    ''' form.
    ''' </summary>
    Public Property MainForm() As ModbusUI.IModbusSlaveForm Implements ModbusUI.IModbusSlaveApplication.MainForm
        Get
            Return mMainForm
        End Get
        Set(ByVal value As ModbusUI.IModbusSlaveForm)
            mMainForm = value
        End Set
    End Property

    Public Property Modificato() As Boolean Implements ModbusUI.IModbusSlaveApplication.Modificato
        Get
            Return mLandadorApplication.Modificato
        End Get
        Set(ByVal value As Boolean)
            mLandadorApplication.Modificato = value
        End Set
    End Property

    Public ReadOnly Property Project() As ModbusUI.IModbusSlaveProject Implements ModbusUI.IModbusSlaveApplication.Project
        Get
            Return mLandadorApplication.Progetto
        End Get
    End Property

    Public ReadOnly Property Icon() As System.Drawing.Icon Implements ModbusUI.IModbusSlaveApplication.Icon
        Get
            Return AssemblyVersion.Icon
        End Get
    End Property

End Class

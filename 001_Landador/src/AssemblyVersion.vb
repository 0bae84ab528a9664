''' <summary>
''' Gathers the product's names, version strings, GUIDs, service and OPC UA server settings, and
''' company contact details as compile-time constants, which any code in the project can read
''' unqualified because module members are shared.
''' </summary>
Module AssemblyVersion

    Public Const Company As String = "Landador"
    Public Const CompanyFull As String = "Landador S.r.l."
    Public Const Copyright As String = "Copyright © 2002-2026 Landador S.r.l."
    Public Const OPTION_NUMBER As Integer = 4
    ''' <summary>
    ''' Private, so these three constants are visible only inside this module, unlike the public
    ''' ones around them.
    ''' </summary>
    Private Const WINDOWS_SERVICE_OPTION As String = "Windows Service"
    Private Const DATABASE_OPTION As String = "Database"
    Private Const UTILITY_VERSION As String = "3.36.2026.0309"

    Public Const ShortName As String = "ModbusSlave"
    Public Const LongName As String = "Modbus Slave"
    Public Const Version As String = "2.19.2026.0925"
    Public Const ProjectExtension As String = ".mosX"
    Public Const GUID As String = "E6BC64D0-49BF-41bc-B161-2872417EA798"
    Public Const OPCName As String = "Landador.ModbusSlave.1"
    Public Const OPCServerGUID As String = "C530F12F-E898-4C4B-92B6-BC28F0257849"
    ''' <summary>
    ''' Company and this name form the settings folder under AppData, so renaming either makes
    ''' settings and log start fresh.
    ''' </summary>
    Public Const ApplicationName As String = "Modbus Slave UA Service Manager"
    Public Const SERVICE_NAME As String = "ModbusSlaveUAService"
    ''' <summary>
    ''' Holds a different value from SERVICE_NAME, so the two cannot stand in for each other.
    ''' </summary>
    Public Const SERVICE_FILE As String = "ModbusSlaveUA"

    Public Const OpcServerName As String = "OPC Server UA Modbus Slave"
    ''' <summary>
    ''' Holds a host and port with no scheme, so an endpoint URL needs a scheme added in front.
    ''' </summary>
    Public Const ServerAddress As String = "localhost:8358"


    Public Const CompanyWEB As String = "http://www.marcomweb.example"
    Public Const CompanyEmail As String = "info@marcomweb.example"

End Module

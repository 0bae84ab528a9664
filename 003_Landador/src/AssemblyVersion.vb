''' <summary>
''' Product facts of Modbus Slave UA read by its windows and licence code. The icon and the About
''' logo are blank placeholders.
''' </summary>
Module AssemblyVersion

    Public Const OPTION_NUMBER As Integer = 4
    Private Const WINDOWS_SERVICE_OPTION As String = "Windows Service"

    ''' <summary>Import/Export of projects is not offered by this product.</summary>
    Public Const ImportEnabled As Boolean = False

    ''' <summary>The licence counts points (variables), so they are shown.</summary>
    Public Const NoLicensePoint As Boolean = False

    Public ReadOnly Property Icon As Icon = New Icon(GetType(AssemblyVersion).Assembly.GetManifestResourceStream("Landador.ModbusSlaveUA.ico"))

    Public ReadOnly Property LogoAbout As Image = New Bitmap(120, 60)

    ''' <summary>Licence options 0..3: only option 1, the Windows service, is used by this product.</summary>
    Public Function OptionEnabled(ByVal i As Integer) As Boolean
        Return i = 1
    End Function

    Public Function OptionName(ByVal i As Integer) As String
        Return If(i = 1, WINDOWS_SERVICE_OPTION, String.Empty)
    End Function

End Module

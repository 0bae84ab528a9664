''' <summary>
''' The program's constant tables: Constants (date/time formats, baud rates) from the data file
''' Risorse/Constants.xml built into the program, and the localized constants of the Modbus UI.
''' Load reads them again in the current UI language.
''' </summary>
Friend Class Configuration

    Public ReadOnly Property Constants As New Risorse.ConstDS

    Public ReadOnly Property ConstantsLoc As ModbusUI.Risorse.ConstLocDS
        Get
            Return ModbusUIConfig.Config.ConstantsLoc
        End Get
    End Property

    Public Sub Load()
        Constants.Clear()
        Using s As IO.Stream = GetType(Configuration).Assembly.GetManifestResourceStream("Landador.Constants.xml")
            Constants.ReadXml(s)
        End Using
        ModbusUIConfig.UpdateLanguage()
    End Sub

End Class

' Holds a Modbus slave project: its slaves, their memory areas, the mappings and the project
' options, exposed through IModbusSlaveProject. The name helpers test a candidate against existing
' slaves or memory areas and find a free name by incrementing a trailing number or appending "_n".
' ConnectAll first gives each slave the write-permission callback and connects it. It then wraps
' every variable of every memory area in a Variabile, publishes it as an OPC tag and keeps the
' wrappers in a private list. DisconnectAll uses that list to remove the tags before disconnecting
' the slaves, so it only removes the tags created by the latest ConnectAll.
Imports Landador.Log
Imports Landador.Modbus
Imports Landador.Mapping
Imports Landador.Configurazione
Imports Landador.ModbusUI
Imports Landador.Driver
Imports Landador.Utility

Namespace Driver

    ''' <summary>
    ''' Project-wide settings kept with the project; OPCServerRate starts at 10 and DateTimeFormat
    ''' starts as a new default DateTimeFormats.
    ''' </summary>
    Public Class ProjectOptions

        Property OPCServerRate As Integer = 10

        Property DateTimeFormat As DateTimeFormats = New DateTimeFormats

    End Class

    Public Class Project
        Inherits UserSettingsBase
        Implements IModbusSlaveProject
        Implements IDisposable

        Private mOpzioniProgetto As ProjectOptions = New ProjectOptions

        ''' <summary>
        ''' The value always comes from App.Nome; the setter discards whatever is assigned.
        ''' </summary>
        Public Property AppName As String Implements IModbusSlaveProject.AppName
            Get
                Return App.Nome
            End Get
            Set(value As String)
            End Set
        End Property

        ''' <summary>
        ''' Follows the same pattern as AppName: the value is read from App.Versione and assignments
        ''' are ignored.
        ''' </summary>
        Property Version As String Implements IModbusSlaveProject.Version
            Get
                Return App.Versione
            End Get
            Set(value As String)
            End Set
        End Property

        ''' <summary>
        ''' Computed on every read from the current local time, as the short date and short time
        ''' joined by a space; assignments are ignored.
        ''' </summary>
        Property DateTime As String Implements IModbusSlaveProject.DateTime
            Get
                Return Now.ToShortDateString & " " & Now.ToShortTimeString
            End Get
            Set(value As String)
            End Set
        End Property

        Public Property OpzioniProgetto As ProjectOptions
            Get
                Return mOpzioniProgetto
            End Get
            Set(value As ProjectOptions)
                mOpzioniProgetto = value
            End Set
        End Property

        ''' <summary>
        ''' Declared WithEvents so that mSlaves_Log receives the collection's Log events.
        ''' </summary>
        Private WithEvents mSlaves As ModbusSlaves = New ModbusSlaves

        ReadOnly Property Slaves As ModbusSlaves Implements IModbusSlaveProject.Slaves
            Get
                Return mSlaves
            End Get
        End Property

        Private ReadOnly mMappings As List(Of Mapping.Mapping) = New List(Of Mapping.Mapping)

        ReadOnly Property Mappings As List(Of Mapping.Mapping)
            Get
                Return mMappings
            End Get
        End Property

        ''' <summary>
        ''' Returns name unchanged when no slave uses it. Otherwise a trailing number of at most
        ''' five digits is incremented, keeping its zero-padded width, until a free name turns up:
        ''' with "Slave01" and "Slave02" taken, "Slave01" yields "Slave03". Names with no trailing
        ''' digits, or with six or more, get "_1", "_2" and so on appended, so a taken "Pump"
        ''' becomes "Pump_1".
        ''' </summary>
        Function GetUniqueSlaveName(ByVal name As String) As String Implements IModbusSlaveProject.GetUniqueSlaveName
            If Not IsPresent(name) Then
                'Unique name.
                Return name
            Else
                'Check if the string ends with digits.
                Dim re As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("\d+$")
                Dim m As System.Text.RegularExpressions.Match = re.Match(name)
                If m.Success And m.Length < 6 Then
                    'String ends with digit = Increment digits.
                    Dim nome As String = name.Substring(0, name.Length - m.Length)
                    Dim num As Integer = CInt(m.Value) + 1
                    ' The string of zeros keeps the original digit width; once the number outgrows
                    ' that width the name simply gets longer, so "A9" becomes "A10".
                    Dim fmt As String = New String("0", m.Length)
                    Do
                        If Not IsPresent(nome & num.ToString(fmt)) Then
                            Return nome & num.ToString(fmt)
                        End If
                        num += 1
                    Loop
                Else
                    'String not ends with digits = Append _1.
                    Dim num As Integer = 1
                    Do
                        If Not IsPresent(name & "_" & num) Then
                            Return name & "_" & num
                        End If
                        num += 1
                    Loop
                End If

            End If
        End Function

        ''' <summary>
        ''' Linear scan comparing each slave's Name with name using the = operator;
        ''' GetUniqueSlaveName calls it for every candidate it tries.
        ''' </summary>
        Function IsPresent(ByVal name As String) As Boolean Implements IModbusSlaveProject.IsPresent
            For Each slave As ModbusSlave In mSlaves
                If slave.Name = name Then
                    Return True
                End If
            Next
            Return False
        End Function

        Function IsMemoryAreaPresent(ByVal slave As ModbusSlave, ByVal name As String) As Boolean Implements IModbusSlaveProject.IsMemoryAreaPresent
            Return slave.MemoryAreas.Contains(name)
        End Function

        ''' <summary>
        ''' Same algorithm as GetUniqueSlaveName, but uniqueness is checked only among the given
        ''' slave's memory areas, so areas on different slaves may share a name.
        ''' </summary>
        Function GetUniqueMemoryAreaName(ByVal slave As ModbusSlave, ByVal name As String) As String Implements IModbusSlaveProject.GetUniqueMemoryAreaName
            If Not IsMemoryAreaPresent(slave, name) Then
                'Unique name.
                Return name
            Else
                'Check if the string ends with digits.
                Dim re As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("\d+$")
                Dim m As System.Text.RegularExpressions.Match = re.Match(name)
                If m.Success And m.Length < 6 Then
                    'String ends with digit = Increment digits.
                    Dim nome As String = name.Substring(0, name.Length - m.Length)
                    Dim num As Integer = CInt(m.Value) + 1
                    Dim fmt As String = New String("0", m.Length)
                    Do
                        If Not IsMemoryAreaPresent(slave, nome & num.ToString(fmt)) Then
                            Return nome & num.ToString(fmt)
                        End If
                        num += 1
                    Loop
                Else
                    'String not ends with digits = Append _1.
                    Dim num As Integer = 1
                    Do
                        If Not IsMemoryAreaPresent(slave, name & "_" & num) Then
                            Return name & "_" & num
                        End If
                        num += 1
                    Loop
                End If
            End If
        End Function

        ''' <summary>
        ''' Lookup from a Modbus variable to its mapping; this class only exposes it and empties it
        ''' in Dispose.
        ''' </summary>
        Private ReadOnly mDictionaryVars As New Dictionary(Of Variable, Mapping.Mapping)

        ReadOnly Property DictionaryVars As Dictionary(Of Variable, Mapping.Mapping)
            Get
                Return mDictionaryVars
            End Get
        End Property

        ''' <summary>
        ''' Shadows the base Restore so that callers get a typed Project from the generic
        ''' UserSettingsBase.Restore.
        ''' </summary>
        Public Shared Shadows Function Restore(ByVal [file] As String) As Project
            Return UserSettingsBase.Restore(Of Project)([file])
        End Function

        ''' <summary>
        ''' Delegates to the file overload, passing an empty file argument.
        ''' </summary>
        Public Shared Shadows Function Restore() As Project
            Return Restore(String.Empty)
        End Function

        Public Sub New()
            MyBase.New(False)
        End Sub

        Public Sub New(ByVal file As String)
            MyBase.New([file], False)
        End Sub

        ''' <summary>
        ''' Forwards each slave log message to the application logger with the prefix "Modbus Slave
        ''' - ", keeping its message type.
        ''' </summary>
        Private Sub mSlaves_Log(ByVal sender As Object, ByVal e As LogEventArgs) Handles mSlaves.Log
            modMain.LandadorApplication.Logger.Write("Modbus Slave - " & e.Message, e.Type, True)
        End Sub

#Region "IDisposable Support"
        Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Only an explicit Dispose (disposing = True) empties the slaves, the mappings and the
            ' variable dictionary; disposedValue is set in both cases, so later calls do nothing.
            If Not Me.disposedValue Then
                If disposing Then
                    mSlaves.Clear()
                    Mappings.Clear()
                    mDictionaryVars.Clear()
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(disposing As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

        ''' <summary>
        ''' Accepts every write request whatever the area, address, count or data; ConnectAll
        ''' assigns it to each slave as its IsWritePermitted callback.
        ''' </summary>
        Private Function IsWritePermitted(ByVal memoryArea As MemoryArea, ByVal startingAddress As UInt16, ByVal elementsNumber As UInt16, ByVal bytes() As Byte) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Holds the wrappers created by ConnectAll; DisconnectAll relies on this list to know
        ''' which OPC tags to remove.
        ''' </summary>
        Private ReadOnly mVariabili As List(Of Variabile) = New List(Of Variabile)

        ''' <summary>
        ''' All slaves are connected before any tag is created.
        ''' </summary>
        Public Sub ConnectAll()
            'Connect client.
            For Each slave As ModbusSlave In Slaves
                slave.IsWritePermitted = AddressOf IsWritePermitted
                slave.Connect()
            Next
            'Connessioni dei tag.
            mVariabili.Clear()
            ' Each wrapper is added as a tag, recorded in mVariabili and given the current Modbus
            ' value, and the tag is then updated on the OPC server with Good quality.
            For Each slave As ModbusSlave In Slaves
                For Each memoryArea As MemoryArea In slave.MemoryAreas
                    For Each modbusVariable As Variable In memoryArea.Variables
                        Dim v As Variabile = New Variabile(modbusVariable)
                        LandadorApplicationOpc.AddTag(v, Quality.Good)
                        mVariabili.Add(v)
                        v.Value = modbusVariable.Value
                        LandadorApplicationOpc.UpdateTag(v, Quality.Good)
                    Next
                Next
            Next
        End Sub

        ''' <summary>
        ''' Runs in the reverse order of ConnectAll: the tags are removed and the list cleared, and
        ''' only then is each slave disconnected.
        ''' </summary>
        Public Sub DisconnectAll()
            For Each v As Variabile In mVariabili
                LandadorApplicationOpc.RemoveTag(v, Quality.Good)
            Next
            mVariabili.Clear()
            For Each slave As ModbusSlave In Slaves
                slave.Disconnect()
            Next
        End Sub

    End Class

End Namespace

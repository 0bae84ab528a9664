' Adapts a Modbus Variable to the IVariable interface used for OPC tags. Name and Description read
' and write through to the wrapped variable, while Datatype, Dynamic, Value and Length ignore
' assignments. Handle and Subscribed live only in this wrapper. When the Modbus variable raises
' Updated, the wrapper raises its own Updated and pushes the new value to the OPC server; values
' written from outside go through WriteValue.
Imports Landador.ModbusUI.VariabileManager
Imports Landador.Driver
Imports Landador.Modbus

Namespace Driver

    Public Class Variabile
        Implements IVariable

#Region "Modbus Variable."

        ''' <summary>
        ''' Declared WithEvents so that mModbusVar_Updated runs whenever the wrapped variable raises
        ''' Updated.
        ''' </summary>
        Private WithEvents mModbusVar As Variable

        Public Sub New(ByVal modbusVar As Variable)
            mModbusVar = modbusVar
        End Sub

        Public Event Updated(sender As Object, e As EventArgs) Implements IVariable.Updated

        Friend Sub OnUpdated()
            RaiseEvent Updated(Me, EventArgs.Empty)
        End Sub

        Property Name As String
            Get
                Return mModbusVar.Name
            End Get
            Set(Value As String)
                mModbusVar.Name = Value
            End Set
        End Property

        Public ReadOnly Property ModbusVar As Variable
            Get
                Return mModbusVar
            End Get
        End Property

        Property Datatype As Landador.Driver.ProtocolDataType
            Get
                Return mModbusVar.DataType
            End Get
            Set(value As Landador.Driver.ProtocolDataType)
            End Set
        End Property

        Property Dynamic As Boolean Implements IVariable.Dynamic
            Get
                Return False
            End Get
            Set
            End Set
        End Property

        Private mHandle As Integer

        ''' <summary>
        ''' Stored only in this wrapper and never passed to the Modbus variable.
        ''' </summary>
        Property Handle As Integer Implements IVariable.Handle
            Get
                Return mHandle
            End Get
            Set(Value As Integer)
                mHandle = Value
            End Set
        End Property

        Property Description As String Implements IVariable.Description
            Get
                Return mModbusVar.Description
            End Get
            Set(value As String)
                mModbusVar.Description = value
            End Set
        End Property

        ReadOnly Property IsWritable As Boolean Implements IVariable.IsWritable
            Get
                Return mModbusVar.IsWritable
            End Get
        End Property

        ''' <summary>
        ''' Dot-separated path of slave, memory area and variable: slave "PLC1", area "HR" and
        ''' variable "Temp" give "PLC1.HR.Temp".
        ''' </summary>
        ReadOnly Property ItemID As String Implements IVariable.ItemID
            Get
                With mModbusVar
                    Return .ModbusSlave.Name & "." & .MemoryArea.Name & "." & .Name
                End With
            End Get
        End Property

        Private mSubscribed As Boolean

        Property Subscribed As Boolean
            Get
                Return mSubscribed
            End Get
            Set(value As Boolean)
                mSubscribed = value
            End Set
        End Property

        ''' <summary>
        ''' Always reads the live Modbus value; the setter discards assignments, so changing the
        ''' value has to go through WriteValue.
        ''' </summary>
        Property Value As Object Implements IVariable.Value
            Get
                Return mModbusVar.Value
            End Get
            Set(Value As Object)
            End Set
        End Property

        ''' <summary>
        ''' Assigns the value to the Modbus variable; any exception from that assignment is logged
        ''' and reported as False instead of propagating. newValue is never changed despite being
        ''' passed ByRef.
        ''' </summary>
        Public Function WriteValue(ByRef newValue As Object) As Boolean Implements IVariable.WriteValue
            Try
                mModbusVar.Value = newValue
                Return True
            Catch ex As Exception
                modMain.LandadorApplication.Logger.WriteError("Write Value error: " & ex.Message, True)
                Return False
            End Try
        End Function

        ReadOnly Property TipoDatiToString As String Implements IVariable.TipoDatiToString
            Get
                Return mModbusVar.DataTypeToString
            End Get
        End Property

        ''' <summary>
        ''' Local listeners are notified first, then the OPC tag is updated with Good quality.
        ''' </summary>
        Private Sub mModbusVar_Updated(sender As Object, e As EventArgs) Handles mModbusVar.Updated
            OnUpdated()
            'Update value on the OPC UA server.
            LandadorApplicationOpc.UpdateTag(Me, Quality.Good)
        End Sub

        Property Length As Integer
            Get
                Return mModbusVar.Length
            End Get
            Set(value As Integer)
            End Set
        End Property

#End Region

    End Class

End Namespace

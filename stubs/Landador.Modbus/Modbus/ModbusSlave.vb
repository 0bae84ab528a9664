' Working replacement for the maker's Landador.Modbus library, written from its callers.
Imports System.Xml.Serialization

Namespace Modbus

    ''' <summary>
    ''' One simulated Modbus slave (a "connection"): between Connect and Disconnect it answers Modbus TCP
    ''' masters on Port for UnitId from its memory areas.
    ''' </summary>
    Public Class ModbusSlave

        Private Shared ReadOnly Rnd As New Random
        Private mServer As ModbusTcpServer

        Public Event Log(sender As Object, e As LogEventArgs)

        ''' <summary>Raised after the memory of one of the slave's areas changed (sender = the area).</summary>
        Public Event ValuesChanged(sender As Object, e As EventArgs)

        Public Sub New()
            MemoryAreas = New MemoryAreas(Me)
        End Sub

        Public Property Name As String = String.Empty

        ''' <summary>TCP port the slave listens on (slaves may share a port: requests go by unit id).</summary>
        Public Property Port As Integer = 502

        ''' <summary>Modbus unit identifier of the slave.</summary>
        Public Property UnitId As Byte = 1

        Public ReadOnly Property MemoryAreas As MemoryAreas

        ''' <summary>Asked before a master's write is applied (not saved).</summary>
        <XmlIgnore> Public Property IsWritePermitted As IsWritePermittedDelegate

        ''' <summary>True between a successful Connect and Disconnect.</summary>
        Public ReadOnly Property IsConnected As Boolean
            Get
                Return mServer IsNot Nothing
            End Get
        End Property

        ''' <summary>Starts answering Modbus TCP requests; a failure (port in use...) is logged.</summary>
        Public Sub Connect()
            If mServer IsNot Nothing Then Return
            Try
                mServer = ModbusTcpServer.Attach(Me)
            Catch ex As Exception
                WriteLog("'" & Name & "' cannot listen on port " & Port & ": " & ex.Message, McLog.TipoLog.Errore)
            End Try
        End Sub

        ''' <summary>Stops serving; the port closes with its last slave.</summary>
        Public Sub Disconnect()
            If mServer Is Nothing Then Return
            mServer.Detach(Me)
            mServer = Nothing
        End Sub

        ''' <summary>Advances every simulated variable of every area by one step.</summary>
        Public Sub SimulationUpdate()
            For Each ma As MemoryArea In MemoryAreas.ToArray()
                For Each v As Variable In ma.Variables.ToArray()
                    Try
                        SyncLock Rnd
                            v.Simulate(Rnd)
                        End SyncLock
                    Catch ex As Exception
                        WriteLog("Simulation of " & v.Name & ": " & ex.Message, McLog.TipoLog.Errore)
                    End Try
                Next
            Next
        End Sub

        ''' <summary>Detached copy (not connected, no handlers) with copies of the areas and their variables.</summary>
        Public Function DeepClone() As ModbusSlave
            Dim c As New ModbusSlave With {.Name = Name, .Port = Port, .UnitId = UnitId}
            For Each ma As MemoryArea In MemoryAreas
                c.MemoryAreas.Add(ma.DeepClone())
            Next
            Return c
        End Function

        Friend Sub OnValuesChanged(area As MemoryArea)
            RaiseEvent ValuesChanged(area, EventArgs.Empty)
        End Sub

        Friend Sub WriteLog(message As String, tipo As McLog.TipoLog)
            Try
                RaiseEvent Log(Me, New LogEventArgs(message, tipo))
            Catch
                ' a failing log handler must not stop the server
            End Try
        End Sub

        ''' <summary>The area of this table holding [address, address + count), or Nothing.</summary>
        Private Function findArea(model As DataModel, address As Integer, count As Integer) As MemoryArea
            Return MemoryAreas.ToArray().FirstOrDefault(Function(a) a.Type = model AndAlso address >= a.StartAddress AndAlso address + count <= a.StartAddress + a.Length)
        End Function

        ''' <summary>Answers one request PDU (function code + data) with the response PDU.</summary>
        Friend Function Process(p As Byte()) As Byte()
            Dim fc As Byte = p(0)
            Try
                If fc < 1 OrElse (fc > 6 AndAlso fc <> 15 AndAlso fc <> 16) Then Return fault(fc, 1)
                If p.Length < 5 Then Return fault(fc, 3)
                Dim address As Integer = p(1) * 256 + p(2)
                Dim qty As Integer = p(3) * 256 + p(4)
                Dim area As MemoryArea
                Select Case fc
                    Case 1, 2, 3, 4
                        Dim bits As Boolean = fc <= 2
                        If p.Length <> 5 OrElse qty < 1 OrElse qty > If(bits, 2000, 125) Then Return fault(fc, 3)
                        area = findArea({DataModel.Coils, DataModel.DiscreteInputs, DataModel.HoldingRegisters, DataModel.InputRegisters}(fc - 1), address, qty)
                        If area Is Nothing Then Return fault(fc, 2)
                        Dim vals As UShort() = area.ReadElements(address - area.StartAddress, qty)
                        Dim n As Integer = If(bits, (qty + 7) \ 8, qty * 2)
                        Dim r(n + 1) As Byte
                        r(0) = fc : r(1) = CByte(n)
                        For i As Integer = 0 To qty - 1
                            If bits Then
                                If vals(i) <> 0 Then r(2 + i \ 8) = r(2 + i \ 8) Or CByte(1 << (i Mod 8))
                            Else
                                r(2 + 2 * i) = CByte(vals(i) >> 8) : r(3 + 2 * i) = CByte(vals(i) And &HFF)
                            End If
                        Next
                        Return r
                    Case 5, 6
                        If p.Length <> 5 OrElse (fc = 5 AndAlso qty <> &HFF00 AndAlso qty <> 0) Then Return fault(fc, 3)
                        area = findArea(If(fc = 5, DataModel.Coils, DataModel.HoldingRegisters), address, 1)
                        If area Is Nothing Then Return fault(fc, 2)
                        If Not permitted(area, address, 1, p.Skip(3).ToArray()) Then Return fault(fc, 4)
                        area.WriteElements(address - area.StartAddress, {CUShort(If(fc = 5, If(qty = 0, 0, 1), qty))})
                        Return p
                    Case Else ' 15, 16
                        Dim bits As Boolean = fc = 15
                        If p.Length < 6 OrElse qty < 1 OrElse qty > If(bits, 1968, 123) Then Return fault(fc, 3)
                        Dim n As Integer = If(bits, (qty + 7) \ 8, qty * 2)
                        If p(5) <> n OrElse p.Length <> 6 + n Then Return fault(fc, 3)
                        area = findArea(If(bits, DataModel.Coils, DataModel.HoldingRegisters), address, qty)
                        If area Is Nothing Then Return fault(fc, 2)
                        Dim data As Byte() = p.Skip(6).ToArray()
                        If Not permitted(area, address, qty, data) Then Return fault(fc, 4)
                        Dim vals(qty - 1) As UShort
                        For i As Integer = 0 To qty - 1
                            vals(i) = If(bits, CUShort((data(i \ 8) >> (i Mod 8)) And 1), CUShort(data(2 * i) * 256 + data(2 * i + 1)))
                        Next
                        area.WriteElements(address - area.StartAddress, vals)
                        Return p.Take(5).ToArray()
                End Select
            Catch ex As Exception
                WriteLog("'" & Name & "' request error: " & ex.Message, McLog.TipoLog.Errore)
                Return fault(fc, 4)
            End Try
        End Function

        Private Function permitted(area As MemoryArea, address As Integer, qty As Integer, data As Byte()) As Boolean
            Dim check As IsWritePermittedDelegate = IsWritePermitted
            Return check Is Nothing OrElse check(area, CUShort(address), CUShort(qty), data)
        End Function

        Friend Shared Function fault(fc As Byte, code As Byte) As Byte()
            Return {CByte(fc Or &H80), code}
        End Function

    End Class

End Namespace

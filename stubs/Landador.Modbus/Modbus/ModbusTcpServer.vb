' Working replacement for the maker's Landador.Modbus library, written from its callers.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading.Tasks

Namespace Modbus

    ''' <summary>
    ''' Modbus TCP listener of one port, shared by the connected slaves on that port: each request goes to
    ''' the slave with its unit id (or to the only slave of the port). Asynchronous sockets, no own threads.
    ''' </summary>
    Friend Class ModbusTcpServer

        Private Shared ReadOnly Servers As New Dictionary(Of Integer, ModbusTcpServer)

        Private ReadOnly mPort As Integer
        Private ReadOnly mListener As TcpListener
        Private ReadOnly mSlaves As New List(Of ModbusSlave)
        Private ReadOnly mClients As New List(Of TcpClient)

        Private Sub New(port As Integer)
            mPort = port
            mListener = New TcpListener(IPAddress.Any, port)
            mListener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
            mListener.Start()
        End Sub

        Friend Shared Function Attach(slave As ModbusSlave) As ModbusTcpServer
            Dim srv As ModbusTcpServer = Nothing
            SyncLock Servers
                If Not Servers.TryGetValue(slave.Port, srv) Then
                    srv = New ModbusTcpServer(slave.Port)
                    Servers.Add(slave.Port, srv)
                    srv.acceptLoop()
                End If
                SyncLock srv.mSlaves
                    srv.mSlaves.Add(slave)
                End SyncLock
            End SyncLock
            slave.WriteLog("'" & slave.Name & "' (unit " & slave.UnitId & ") listening on port " & slave.Port, McLog.TipoLog.Informazioni)
            Return srv
        End Function

        Friend Sub Detach(slave As ModbusSlave)
            Dim last As Boolean
            SyncLock Servers
                SyncLock mSlaves
                    mSlaves.Remove(slave)
                    last = mSlaves.Count = 0
                End SyncLock
                If last Then Servers.Remove(mPort)
            End SyncLock
            If last Then
                mListener.Stop()
                SyncLock mClients
                    For Each c As TcpClient In mClients
                        c.Close()
                    Next
                    mClients.Clear()
                End SyncLock
            End If
            slave.WriteLog("'" & slave.Name & "' stopped on port " & mPort, McLog.TipoLog.Informazioni)
        End Sub

        Private Function logSlave() As ModbusSlave
            SyncLock mSlaves
                Return mSlaves.FirstOrDefault()
            End SyncLock
        End Function

        Private Async Sub acceptLoop()
            Do
                Dim c As TcpClient
                Try
                    c = Await mListener.AcceptTcpClientAsync().ConfigureAwait(False)
                Catch
                    Return ' listener stopped
                End Try
                SyncLock mClients
                    mClients.Add(c)
                End SyncLock
                serve(c)
            Loop
        End Sub

        Private Async Sub serve(c As TcpClient)
            Dim who As String = "?"
            Try
                who = c.Client.RemoteEndPoint.ToString
                logSlave()?.WriteLog("Master " & who & " connected on port " & mPort, McLog.TipoLog.Informazioni)
                Dim s As NetworkStream = c.GetStream()
                Dim head(6) As Byte
                Do
                    If Not Await readFull(s, head).ConfigureAwait(False) Then Exit Do
                    Dim len As Integer = head(4) * 256 + head(5)
                    If head(2) <> 0 OrElse head(3) <> 0 OrElse len < 2 OrElse len > 254 Then Exit Do
                    Dim pdu(len - 2) As Byte
                    If Not Await readFull(s, pdu).ConfigureAwait(False) Then Exit Do
                    Dim r As Byte() = answer(head(6), pdu)
                    Dim frame(6 + r.Length) As Byte
                    Array.Copy(head, frame, 7)
                    frame(4) = CByte((r.Length + 1) >> 8) : frame(5) = CByte((r.Length + 1) And &HFF)
                    Array.Copy(r, 0, frame, 7, r.Length)
                    Await s.WriteAsync(frame, 0, frame.Length).ConfigureAwait(False)
                Loop
            Catch
                ' connection closed or reset
            End Try
            c.Close()
            SyncLock mClients
                mClients.Remove(c)
            End SyncLock
            logSlave()?.WriteLog("Master " & who & " disconnected from port " & mPort, McLog.TipoLog.Informazioni)
        End Sub

        Private Function answer(unit As Byte, pdu As Byte()) As Byte()
            Dim slave As ModbusSlave
            SyncLock mSlaves
                slave = mSlaves.FirstOrDefault(Function(x) x.UnitId = unit)
                If slave Is Nothing AndAlso mSlaves.Count = 1 Then slave = mSlaves(0)
            End SyncLock
            If slave Is Nothing Then Return ModbusSlave.fault(pdu(0), 11) ' gateway target device failed to respond
            Dim r As Byte() = slave.Process(pdu)
            If r(0) >= &H80 Then slave.WriteLog("'" & slave.Name & "' exception " & r(1) & " to function " & pdu(0), McLog.TipoLog.Trace)
            Return r
        End Function

        Private Shared Async Function readFull(s As NetworkStream, buf As Byte()) As Task(Of Boolean)
            Dim n As Integer = 0
            Do While n < buf.Length
                Dim k As Integer = Await s.ReadAsync(buf, n, buf.Length - n).ConfigureAwait(False)
                If k = 0 Then Return False
                n += k
            Loop
            Return True
        End Function

    End Class

End Namespace

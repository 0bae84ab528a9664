Imports System.Net.Sockets

''' <summary>A Modbus TCP master on 127.0.0.1 for the tests: unit 1, one request a connection.</summary>
Friend Module ModbusMaster

    ''' <summary>Sends function fc with a 16-bit address and a 16-bit value or count; returns the response PDU.</summary>
    Function Request(port As Integer, fc As Byte, address As Integer, value As Integer) As Byte()
        Using c As New TcpClient("127.0.0.1", port) With {.ReceiveTimeout = 5000}
            Dim s = c.GetStream()
            Dim req As Byte() = {0, 1, 0, 0, 0, 6, 1, fc, CByte(address >> 8), CByte(address And 255), CByte(value >> 8), CByte(value And 255)}
            s.Write(req, 0, req.Length)
            Dim buf(259) As Byte, n As Integer
            Do
                Dim k = s.Read(buf, n, buf.Length - n)
                If k = 0 Then Throw New IOException("closed")
                n += k
            Loop Until n >= 6 AndAlso n >= 6 + buf(5)
            Return buf.Skip(7).Take(buf(5) - 1).ToArray()
        End Using
    End Function

    ''' <summary>Reads count registers with fc 3 (holding) or 4 (input).</summary>
    Function Registers(port As Integer, fc As Byte, address As Integer, count As Integer) As Integer()
        Dim r = Request(port, fc, address, count)
        Return Enumerable.Range(0, count).Select(Function(i) r(2 + 2 * i) * 256 + r(3 + 2 * i)).ToArray()
    End Function

End Module

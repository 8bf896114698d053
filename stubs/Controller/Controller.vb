' Stand-in for the Modbus TCP controller (unit 1, port 502) that the form polls and writes. It serves
' each client on its own connection: functions 2 and 5 on one table of bits, 4, 6 and 16 on one
' table of 16-bit registers. The tables start at zero and change only by writes.
' It listens on 127.0.0.1:502.
Public Class Controller
    ''' <summary>
    ''' Counts are not held to the Modbus limits of 2000 bits or 125 registers, and a zero count is
    ''' answered, where a Modbus device refuses both with exception 3; only a range past the table
    ''' is refused here.
    ''' </summary>
    Public Const Size As Integer = 1024
    Public ReadOnly Bits(Size - 1) As Boolean
    Public ReadOnly Registers(Size - 1) As UShort
    Private ReadOnly listener As TcpListener

    Public Shared Sub Main()
        Dim unit As New Controller("127.0.0.1", 502)
        Console.WriteLine("Modbus TCP controller stand-in on 127.0.0.1:502")
        unit.Listen()
    End Sub

    Public Sub New(ByVal host As String, ByVal port As Integer)
        listener = New TcpListener(IPAddress.Parse(host), port)
        listener.Start()
    End Sub

    ''' <summary>Accepts clients until Stop, each served on a thread of its own.</summary>
    Public Sub Listen()
        Try
            Do
                Dim client As TcpClient = listener.AcceptTcpClient()
                Dim t As New Thread(Sub() Serve(client))
                t.IsBackground = True
                t.Start()
            Loop
        Catch ex As SocketException
        End Try
    End Sub

    Public Sub [Stop]()
        listener.Stop()
    End Sub

    Private Sub Serve(ByVal client As TcpClient)
        Using client
            Dim stream As NetworkStream = client.GetStream()
            Try
                Do
                    Dim header() As Byte = ReadExactly(stream, 7)
                    If header Is Nothing Then Return
                    Dim pdu() As Byte = ReadExactly(stream, (header(4) * 256 + header(5)) - 1)
                    If pdu Is Nothing Then Return
                    Dim reply() As Byte = Answer(pdu)
                    Dim frame(6 + reply.Length) As Byte
                    Array.Copy(header, frame, 4)
                    frame(4) = CByte((reply.Length + 1) >> 8)
                    frame(5) = CByte((reply.Length + 1) And &HFF)
                    frame(6) = header(6)
                    reply.CopyTo(frame, 7)
                    stream.Write(frame, 0, frame.Length)
                Loop
            Catch ex As Exception
            End Try
        End Using
    End Sub

    Private Shared Function ReadExactly(ByVal stream As NetworkStream, ByVal count As Integer) As Byte()
        Dim buf(count - 1) As Byte
        Dim got As Integer = 0
        While got < count
            Dim n As Integer = stream.Read(buf, got, count - got)
            If n = 0 Then Return Nothing
            got += n
        End While
        Return buf
    End Function

    ''' <summary>The reply PDU to a request PDU: function code first, then its data.</summary>
    Public Function Answer(ByVal pdu() As Byte) As Byte()
        Dim fc As Byte = pdu(0)
        Dim address As Integer = pdu(1) * 256 + pdu(2)
        Dim value As Integer = pdu(3) * 256 + pdu(4)
        SyncLock Me
            Select Case fc
                Case 2
                    If address + value > Size Then Return Refuse(fc, 2)
                    Dim reply(1 + (value + 7) \ 8) As Byte
                    reply(0) = fc
                    reply(1) = CByte((value + 7) \ 8)
                    For i As Integer = 0 To value - 1
                        If Bits(address + i) Then reply(2 + i \ 8) = reply(2 + i \ 8) Or CByte(1 << (i Mod 8))
                    Next
                    Return reply
                Case 4
                    If address + value > Size Then Return Refuse(fc, 2)
                    Dim reply(1 + value * 2) As Byte
                    reply(0) = fc
                    reply(1) = CByte(value * 2)
                    For i As Integer = 0 To value - 1
                        reply(2 + i * 2) = CByte(Registers(address + i) >> 8)
                        reply(3 + i * 2) = CByte(Registers(address + i) And &HFF)
                    Next
                    Return reply
                Case 5, 6
                    If address >= Size Then Return Refuse(fc, 2)
                    ' Any value other than FF00 turns the bit off here, where a Modbus device
                    ' refuses values other than FF00 and 0000 with exception 3.
                    If fc = 5 Then Bits(address) = (value = &HFF00) Else Registers(address) = CUShort(value)
                    Return pdu
                Case 16
                    If address + value > Size Then Return Refuse(fc, 2)
                    For i As Integer = 0 To value - 1
                        Registers(address + i) = CUShort(pdu(6 + i * 2) * 256 + pdu(7 + i * 2))
                    Next
                    Return New Byte() {fc, pdu(1), pdu(2), pdu(3), pdu(4)}
                Case Else
                    Return Refuse(fc, 1)
            End Select
        End SyncLock
    End Function

    Private Shared Function Refuse(ByVal fc As Byte, ByVal code As Byte) As Byte()
        Return New Byte() {CByte(fc Or &H80), code}
    End Function
End Class

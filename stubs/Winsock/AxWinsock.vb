' Stand-in for the Winsock ActiveX control (MSWinsockLib / AxMSWinsockLib), which has no COM and no
' package here. It holds only the members that Form1 calls, and talks TCP on a System.Net.Sockets
' socket: Connect, SendData, GetData, Close and the DataArrival event.
Namespace MSWinsockLib
    Public Enum ProtocolConstants
        sckTCPProtocol = 0
        sckUDPProtocol = 1
    End Enum

    Public Enum StateConstants
        sckClosed = 0
        sckOpen = 1
        sckListening = 2
        sckConnectionPending = 3
        sckResolvingHost = 4
        sckHostResolved = 5
        sckConnecting = 6
        sckConnected = 7
        sckClosing = 8
        sckError = 9
    End Enum
End Namespace

Namespace AxMSWinsockLib
    ''' <summary>
    ''' Empty here, while the control's DataArrival arguments carry bytesTotal, the number of bytes
    ''' waiting.
    ''' </summary>
    Public Class DMSWinsockControlEvents_DataArrivalEvent
    End Class

    ' Mono's AxHost can't host a control, so this one is a plain Control.
    Public Class AxWinsock
        Inherits Control
        Implements ComponentModel.ISupportInitialize

        Public Event DataArrival(ByVal sender As Object, ByVal e As DMSWinsockControlEvents_DataArrivalEvent)

        Public Property RemoteHost As String
        Public Property RemotePort As Integer
        Public Property Protocol As MSWinsockLib.ProtocolConstants
        Public Property OcxState As AxHost.State

        Private state As MSWinsockLib.StateConstants = MSWinsockLib.StateConstants.sckClosed
        Private sock As Socket
        Private pending As New IO.MemoryStream

        Public ReadOnly Property CtlState As MSWinsockLib.StateConstants
            Get
                Return state
            End Get
        End Property

        Public Sub Connect()
            ' Protocol is ignored and a TCP socket is always opened, unlike the control, which
            ' uses UDP when Protocol says so.
            Dim s As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            sock = s
            state = MSWinsockLib.StateConstants.sckConnecting
            s.BeginConnect(RemoteHost, RemotePort, Sub(ar) Connected(s, ar), Nothing)
        End Sub

        Private Sub Connected(ByVal s As Socket, ByVal ar As IAsyncResult)
            Try
                s.EndConnect(ar)
                SetState(s, MSWinsockLib.StateConstants.sckConnected)
                Receive(s)
            Catch ex As Exception
                SetState(s, MSWinsockLib.StateConstants.sckError)
            End Try
        End Sub

        Private Sub Receive(ByVal s As Socket)
            Dim chunk(4095) As Byte
            s.BeginReceive(chunk, 0, chunk.Length, SocketFlags.None, Sub(ar) Received(s, chunk, ar), Nothing)
        End Sub

        Private Sub Received(ByVal s As Socket, ByVal chunk() As Byte, ByVal ar As IAsyncResult)
            Try
                Dim n As Integer = s.EndReceive(ar)
                If n = 0 Then
                    SetState(s, MSWinsockLib.StateConstants.sckClosing)
                    Return
                End If
                SyncLock pending
                    pending.Write(chunk, 0, n)
                End SyncLock
                BeginInvoke(New MethodInvoker(AddressOf RaiseArrival))
                Receive(s)
            Catch ex As Exception
                SetState(s, MSWinsockLib.StateConstants.sckError)
            End Try
        End Sub

        ' One post may find the bytes of several receives, so a later post may find none.
        Private Sub RaiseArrival()
            Dim waiting As Boolean
            SyncLock pending
                waiting = pending.Length > 0
            End SyncLock
            If waiting Then RaiseEvent DataArrival(Me, New DMSWinsockControlEvents_DataArrivalEvent())
        End Sub

        Private Sub SetState(ByVal s As Socket, ByVal value As MSWinsockLib.StateConstants)
            If s Is sock Then state = value
        End Sub

        ''' <summary>
        ''' The control's GetData also takes an optional type and maximum length; this one always
        ''' hands back and clears every waiting byte.
        ''' </summary>
        Public Sub GetData(ByRef data As Byte())
            SyncLock pending
                data = pending.ToArray()
                pending.SetLength(0)
            End SyncLock
        End Sub

        Public Sub SendData(ByVal data As Byte())
            If state <> MSWinsockLib.StateConstants.sckConnected Then
                ' An InvalidOperationException is thrown here, where the control raises a COM
                ' error with this text.
                Throw New InvalidOperationException("Wrong protocol or connection state for the requested transaction or request")
            End If
            sock.Send(data)
        End Sub

        Public Sub Close()
            Dim s As Socket = sock
            sock = Nothing
            state = MSWinsockLib.StateConstants.sckClosed
            SyncLock pending
                pending.SetLength(0)
            End SyncLock
            If s IsNot Nothing Then s.Close()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Public Sub BeginInit() Implements ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace

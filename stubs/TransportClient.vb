' Stand-in for the register vendor's SDK transport, which is not to be had. No serial port or
' socket is opened: each request goes to the in-memory register in TransportClient.Register.

Public NotInheritable Class TransportClient
    ''' <summary>The register at the other end of the link: one per process, and a test may put a new one here.</summary>
    Public Shared Register As New CashRegister()
    Private Shared connected As Boolean

    ''' <summary>0 when RS232 names a port, or TCPIP names a server address and port.</summary>
    Public Shared Function Initialize(ByVal kind As ConnectionKind, ByVal settings As PortSettings) As Integer
        Dim good As Boolean = If(kind = ConnectionKind.RS232, Not String.IsNullOrEmpty(settings.strSerialPort),
                                 Not String.IsNullOrEmpty(settings.strServerAddr) AndAlso settings.iServerPort > 0)
        If good Then connected = True
        Return If(good, RegisterError.None, RegisterError.BadPortSettings)
    End Function

    Public Shared Function IsConnected() As Boolean
        Return connected
    End Function

    ''' <summary>Drops the link; the register keeps its memory.</summary>
    Public Shared Sub Reset()
        connected = False
    End Sub

    Public Shared Function MasterProcessReq(ByVal tag As Integer, ByVal req As MessageData, ByRef rsp As MessageData) As Integer
        If Not connected Then Return RegisterError.NotConnected
        SyncLock Register
            Return Register.Handle(tag, req, rsp)
        End SyncLock
    End Function
End Class

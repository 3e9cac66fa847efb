' Provides blocking IPv4 TCP helpers for a client. Call SocketConnectToServer first; it returns
' Nothing on any failure. Then pass the returned socket to the send and receive functions. These
' convert text one byte per character through UtilString. On any exception they append a timeout
' message to MdlErrore and return False.
Imports System.Net.Sockets
Module MdlUtilSocket

    Friend Function SocketConnectToServer(ByVal RemoteAddress As String, ByVal RemotePort As Integer) As System.Net.Sockets.Socket

        Dim SocketClient As Socket = Nothing

        'Apre il socket 
        Try
            SocketClient = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            SocketClient.Connect(RemoteAddress, RemotePort)
        Catch
            Return Nothing


        End Try


        Return SocketClient
    End Function

    Friend Function SocketSendToServer(ByVal SocketClient As Socket, ByVal StTesto As String, Optional ByVal MilliTimeOut As Integer = 5000) As Boolean
        'Parte la sottomissione
        Dim ArrayToSend() As Byte
        ArrayToSend = UtilString.String2ByteArray(StTesto)

        Try
            SocketClient.SendTimeout = MilliTimeOut
            ' Every exception raised here, whatever its cause, is reported as a transmission
            ' timeout.
            SocketClient.Send(ArrayToSend, ArrayToSend.Length, SocketFlags.None)

        Catch
            AppendErrore("Timeout nella trasmissione.")

            Return False
        End Try
        Return True
    End Function


    Friend Function SocketReceiveFromServer(ByVal SocketClient As Socket, ByRef StTesto As String, Optional ByVal MilliTimeOut As Integer = 5000) As Boolean
        Dim ByteRX As Integer
        ' The array is declared with 1024 as its upper bound, so it has 1025 elements; each
        ' Receive fills at most 1024 of them.
        Dim ArrayToReceive(1024) As Byte
        StTesto = ""

        Do
            Try
                SocketClient.ReceiveTimeout = MilliTimeOut

                ' Only the first Receive waits for data, up to the timeout. The loop goes on only
                ' while Available shows bytes already queued, so data that arrives after a pause
                ' is left for the next call.
                ByteRX = SocketClient.Receive(ArrayToReceive, 1024, SocketFlags.None)
            Catch
                AppendErrore("Timeout nella ricezione.")
                Return False
            End Try
            StTesto = StTesto & UtilString.ByteArray2String(ArrayToReceive, ByteRX)

        Loop Until SocketClient.Available <= 0

        Return True

    End Function
End Module

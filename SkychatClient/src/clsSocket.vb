Imports System.Net.Sockets

Public Class clsSocket

    Public Sub ConnectSocket(ByVal strAddress As String, ByVal intPort As Integer)

        Dim serverHost As System.Net.IPHostEntry
        Dim serverEndPoint As System.Net.IPEndPoint
        Dim myCallBack As AsyncCallback
        ' The first address DNS returns for the host is the one used.
        serverHost = System.Net.Dns.GetHostEntry(strAddress)
        serverEndPoint = New System.Net.IPEndPoint(serverHost.AddressList(0), intPort)
        myCallBack = New AsyncCallback(AddressOf ConnectedTo)
        modDeclares.Sock.BeginConnect(serverEndPoint, myCallBack, modDeclares.Sock)

    End Sub

    Private Sub ConnectedTo(ByVal [async] As System.IAsyncResult)

        Dim buffer() As Byte
        Dim myCallBack As AsyncCallback
        Dim packets As New clsPackets
        myCallBack = New AsyncCallback(AddressOf DataArrival)
        ReDim buffer(1023)

        Try

            modDeclares.Sock.EndConnect([async])
            ' A receive sized by Available, normally zero just after connecting, only signals when
            ' data arrives; the connect request with version 3 then opens the handshake.
            modDeclares.Sock.BeginReceive(buffer, 0, modDeclares.Sock.Available, SocketFlags.None, myCallBack, modDeclares.Sock)
            packets.send_SC_REQUESTCONNECT(3)

        Catch ex As System.Net.Sockets.SocketException

            MessageBox.Show("Could not connect to the server.", "SkyNET", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    Private Sub DataArrival(ByVal [async] As System.IAsyncResult)


        Dim myCallBack As AsyncCallback = New AsyncCallback(AddressOf DataArrival)
        Dim buffer() As Byte
        Dim packets As New clsPackets
        ' Static: the bytes of a packet that is not yet whole wait here for the next receive.
        Static pendingBytes As New List(Of Byte)
        Dim tempbuf As New clsBuffer
        Dim packetLen As Integer


        Try

            ' The receive itself moves no data; the bytes now waiting are read synchronously
            ' below.
            modDeclares.Sock.EndReceive([async])
            ' The zero-byte receive ends with nothing to read only when the server has closed.
            If modDeclares.Sock.Available = 0 Then Throw New SocketException(SocketError.ConnectionReset)
            ReDim buffer(modDeclares.Sock.Available - 1)
            modDeclares.Sock.Receive(buffer)

            For i As Integer = 0 To buffer.Length - 1
                pendingBytes.Add(buffer(i))
            Next

            While pendingBytes.Count <> 0

                If pendingBytes.Count < 4 Then
                    Exit While
                End If

                ' Bytes 2 and 3 hold the frame length low byte first, header included: with 10
                ' pending bytes and a length of 7, one packet is parsed and 3 bytes wait for the
                ' next receive.
                packetLen = tempbuf.GetWORD(pendingBytes(2), pendingBytes(3))
                ' A length under 4 or beyond what has arrived stops parsing and leaves the bytes
                ' pending.
                If packetLen < 4 OrElse packetLen > pendingBytes.Count Then
                    Exit While
                End If

                ' The packet array is at least 1024 bytes long, so reads past the payload find
                ' zeros instead of running off the end.
                Dim packet(Math.Max(packetLen, 1024) - 1) As Byte
                For i As Integer = 0 To packetLen - 1
                    packet(i) = pendingBytes(i)
                Next
                pendingBytes.RemoveRange(0, packetLen)
                ' ParseSC runs on the socket's callback thread, which is why the handlers go
                ' through form.Invoke.
                packets.ParseSC(packet)

            End While
            ' Another zero-length receive is queued, so this method runs again when more data
            ' arrives.
            modDeclares.Sock.BeginReceive(buffer, 0, 0, SocketFlags.None, myCallBack, modDeclares.Sock)


        Catch ex As System.Net.Sockets.SocketException

            ' Any socket error ends the session and closes the shared socket.
            MessageBox.Show("You have been disconnected.", "SkyNET", MessageBoxButtons.OK, MessageBoxIcon.Error)
            modDeclares.Sock.Close()

        End Try

    End Sub

End Class

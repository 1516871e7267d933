' Stand-in for the Skychat chat server, which can't be had here. It listens on 127.0.0.1:9732,
' keeps accounts in memory for as long as it runs and serves one channel to several clients over
' the client's packet protocol. Start it with a news line as its arguments to send that as news.
Module SkychatServer

    Const ChannelName As String = "Skychat"

    Class Account
        Public Hash As Byte()
        Public Key As Integer
    End Class

    Class Client
        Public Sock As Socket
        Public ClientToken As Integer
        Public ServerToken As Integer
        Public Name As String
        Public Announced As Boolean
        Public Ping As Integer
    End Class

    ReadOnly Accounts As New Dictionary(Of String, Account)
    ReadOnly Channel As New List(Of Client)
    ReadOnly Tokens As New Random
    Dim News As String

    Sub Main(args As String())
        If args.Length > 0 Then News = String.Join(" ", args)
        Dim listener As New TcpListener(IPAddress.Loopback, 9732)
        listener.Start()
        Console.WriteLine("Skychat stand-in server on 127.0.0.1:9732")
        Do
            Dim user As New Client With {.Sock = listener.AcceptSocket()}
            Dim worker As New Thread(Sub() Serve(user)) With {.IsBackground = True}
            worker.Start()
        Loop
    End Sub

    ''' <summary>Reads packets framed by their length field until the client goes away.</summary>
    Sub Serve(user As Client)
        Try
            Dim header(3) As Byte
            Do
                ReadFully(user.Sock, header)
                Dim body(BitConverter.ToUInt16(header, 2) - 5) As Byte
                ReadFully(user.Sock, body)
                SyncLock Channel
                    Handle(user, header(1), New BinaryReader(New MemoryStream(body)))
                End SyncLock
            Loop
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException
        End Try
        SyncLock Channel
            If Channel.Remove(user) Then ToChannel(ChatEvent(2, user, ""))
        End SyncLock
        user.Sock.Close()
    End Sub

    Sub ReadFully(sock As Socket, data As Byte())
        Dim got As Integer = 0
        Do While got < data.Length
            Dim n = sock.Receive(data, got, data.Length - got, SocketFlags.None)
            If n = 0 Then Throw New EndOfStreamException()
            got += n
        Loop
    End Sub

    Sub Handle(user As Client, id As Byte, packet As BinaryReader)
        Select Case id
            Case 1 'connect: version, client token
                Dim version = packet.ReadByte()
                user.ClientToken = packet.ReadInt32()
                user.ServerToken = Tokens.Next()
                If version = 3 Then
                    Send(user, 1, {1, 1}, BitConverter.GetBytes(user.ServerToken))
                Else
                    Send(user, 1, {0})
                End If
            Case 7 'create account: name, hash length, SHA-1 of the password, AUTHKEY
                Dim name = ReadCString(packet)
                Dim hash = packet.ReadBytes(packet.ReadInt16())
                Dim key = packet.ReadInt32()
                Dim answer As Byte
                If Accounts.ContainsKey(name) Then
                    answer = 1
                ElseIf name = "" OrElse Not name.All(AddressOf Char.IsLetterOrDigit) Then
                    answer = 2
                ElseIf key < 100000000 OrElse key > 999999999 OrElse Accounts.Values.Any(Function(a) a.Key = key) Then
                    answer = 5
                Else
                    Accounts(name) = New Account With {.Hash = hash, .Key = key}
                End If
                Send(user, 7, {answer})
            Case 2 'login: name, hash length, SHA-1 of (stored hash, client token, server token)
                Dim name = ReadCString(packet)
                Dim hash = packet.ReadBytes(packet.ReadInt16())
                Dim answer As Byte = 2
                If Accounts.ContainsKey(name) Then
                    Dim expected = SHA1.Create().ComputeHash(Accounts(name).Hash.Concat(BitConverter.GetBytes(user.ClientToken)).Concat(BitConverter.GetBytes(user.ServerToken)).ToArray())
                    answer = If(expected.SequenceEqual(hash), CByte(0), CByte(1))
                    If answer = 0 Then user.Name = name
                End If
                Send(user, 2, {answer})
            Case 3 'enter chat
                If user.Name Is Nothing Then
                    Send(user, 3, {1})
                    Return
                End If
                Send(user, 3, {0})
                Channel.Add(user)
                Send(user, 5, ChatEvent(6, user, ChannelName))
                For Each other In Channel
                    Send(user, 5, ChatEvent(0, other, ""))
                Next
                If News IsNot Nothing Then Send(user, 10, CString(News))
                Send(user, 8, BitConverter.GetBytes(Environment.TickCount))
            Case 4 'chat line
                Dim text = ReadCString(packet)
                If Channel.Contains(user) Then ToChannel(ChatEvent(4, user, text))
            Case 8 'ping echo; the first one in the channel tells the others of the newcomer
                user.Ping = Environment.TickCount - packet.ReadInt32()
                If Channel.Contains(user) AndAlso Not user.Announced Then
                    user.Announced = True
                    For Each other In Channel.Where(Function(c) c IsNot user)
                        Send(other, 5, ChatEvent(1, user, ""))
                    Next
                End If
            Case 9 'keep-alive
        End Select
    End Sub

    ''' <summary>Packet 5: event, flags, ping, user, text.</summary>
    Function ChatEvent(kind As Byte, user As Client, text As String) As Byte()
        Return {kind}.Concat(BitConverter.GetBytes(0)).Concat(BitConverter.GetBytes(user.Ping)).Concat(CString(user.Name)).Concat(CString(text)).ToArray()
    End Function

    Sub ToChannel(chatEvent As Byte())
        For Each user In Channel
            Send(user, 5, chatEvent)
        Next
    End Sub

    Sub Send(user As Client, id As Byte, ParamArray parts As Byte()())
        Dim data = parts.SelectMany(Function(p) p).ToArray()
        Dim packet = New Byte() {23, id}.Concat(BitConverter.GetBytes(CUShort(data.Length + 4))).Concat(data).ToArray()
        Try
            user.Sock.Send(packet)
        Catch ex As SocketException
        End Try
    End Sub

    Function CString(text As String) As Byte()
        Return System.Text.Encoding.ASCII.GetBytes(text & vbNullChar)
    End Function

    Function ReadCString(packet As BinaryReader) As String
        Dim text As New List(Of Byte)
        Dim b = packet.ReadByte()
        Do While b <> 0
            text.Add(b)
            b = packet.ReadByte()
        Loop
        Return System.Text.Encoding.ASCII.GetString(text.ToArray())
    End Function

End Module

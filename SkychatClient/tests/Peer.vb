''' <summary>
''' Plays the chat server for one test: starts the client's own frmMain as the program does, its
''' server setting pointed at 127.0.0.1, accepts its connection and speaks the packet protocol.
''' </summary>
Friend NotInheritable Class Peer
    Implements IDisposable

    Public ReadOnly Form As New frmMain
    Public ReadOnly Sock As Socket
    Private ReadOnly Listener As New TcpListener(IPAddress.Loopback, 9732)

    Public Sub New()
        Global.SkychatClient.My.MySettings.Default("Server") = "127.0.0.1"
        Listener.Start()
        modDeclares.Sock = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        Form.Show()
        Pump(Function() Listener.Pending())
        Sock = Listener.AcceptSocket()
    End Sub

    ''' <summary>Reads one packet by its declared length and returns its payload.</summary>
    Public Function Receive(id As Byte) As Byte()
        Dim header(3) As Byte
        Pump(Function() Sock.Available >= 4)
        Sock.Receive(header, 4, SocketFlags.Peek)
        Assert.Equal(New Byte() {23, id}, header.Take(2).ToArray())
        Dim length As Integer = BitConverter.ToUInt16(header, 2)
        Pump(Function() Sock.Available >= length)
        Dim packet(length - 1) As Byte
        Sock.Receive(packet)
        Return packet.Skip(4).ToArray()
    End Function

    Public Sub Send(id As Byte, ParamArray parts() As Object)
        Dim data = Payload(parts)
        Sock.Send(New Byte() {23, id}.Concat(BitConverter.GetBytes(CUShort(data.Length + 4))).Concat(data).ToArray())
    End Sub

    ''' <summary>Bytes as they go on the wire: Byte, Int16, Int32, byte arrays and CStrings.</summary>
    Public Shared Function Payload(ParamArray parts() As Object) As Byte()
        Dim data As New MemoryStream
        For Each part In parts
            Dim bytes As Byte()
            Select Case True
                Case TypeOf part Is Byte : bytes = {CByte(part)}
                Case TypeOf part Is Short : bytes = BitConverter.GetBytes(CShort(part))
                Case TypeOf part Is Integer : bytes = BitConverter.GetBytes(CInt(part))
                Case TypeOf part Is String : bytes = Text.Encoding.ASCII.GetBytes(part & vbNullChar)
                Case Else : bytes = part
            End Select
            data.Write(bytes, 0, bytes.Length)
        Next
        Return data.ToArray()
    End Function

    ''' <summary>Runs the form's messages until done holds, or fails after five seconds.</summary>
    Public Shared Sub Pump(done As Func(Of Boolean))
        Dim deadline = Date.Now.AddSeconds(5)
        Do Until done()
            If Date.Now > deadline Then Throw New TimeoutException()
            Application.DoEvents()
            Thread.Sleep(5)
        Loop
    End Sub

    ''' <summary>Raises a control's event the way the framework does, through its On... method.</summary>
    Public Shared Sub Raise(target As Object, method As String, e As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, {e})
    End Sub

    ''' <summary>Runs action, closes the message box that it or the socket's thread shows, and
    ''' returns the box's text.</summary>
    Public Shared Function MessageDuring(action As Action) As String
        Dim text As String = Nothing
        Dim watcher As New Thread(
            Sub()
                Do While text Is Nothing
                    Try
                        For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToArray()
                            box.BeginInvoke(New Action(AddressOf box.Close))
                            text = CStr(box.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(box))
                        Next
                    Catch ex As InvalidOperationException
                    End Try
                    Thread.Sleep(10)
                Loop
            End Sub) With {.IsBackground = True}
        watcher.Start()
        action()
        Pump(Function() text IsNot Nothing)
        Return text
    End Function

    ''' <summary>Connections stay open to the end of the run: a closed one would bring the client's
    ''' disconnect message, from its socket's thread.</summary>
    Private Shared ReadOnly Connections As New List(Of Socket)

    Public Sub Dispose() Implements IDisposable.Dispose
        Connections.Add(Sock)
        Listener.Stop()
        Form.Dispose()
    End Sub

End Class

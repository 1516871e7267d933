<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The client's jobs, each run through its own frmMain against a Peer on 127.0.0.1.
''' </summary>
Public Class ClientJobTests

    ''' <summary>
    ''' A new server token for each test, since xUnit builds a fresh instance of the class per test;
    ''' the login test folds it into the expected hash.
    ''' </summary>
    Private ReadOnly Token As Integer = New Random().Next()

    ''' <summary>Starts the client and answers its packet 1: accepted, AUTHKEY box as asked.</summary>
    Private Function Connected(Optional authkey As Byte = 1) As Peer
        Dim peer As New Peer
        Dim request = peer.Receive(1)
        ' The client opens with packet 1: a byte 3, then its own ClientToken.
        Assert.Equal(Peer.Payload(CByte(3), modDeclares.ClientToken), request)
        peer.Send(1, CByte(1), authkey, Token)
        ' Waiting until ServerToken matches means the client has handled the answer before the
        ' test sends or clicks anything further.
        Peer.Pump(Function() modDeclares.ServerToken = Token)
        Return peer
    End Function

    Private Shared Sub Click(control As Control)
        Peer.Raise(control, "OnClick", EventArgs.Empty)
    End Sub

    Private Shared Sub PressEnter(peer As Peer)
        Peer.Raise(peer.Form.txtSend, "OnKeyPress", New KeyPressEventArgs(ControlChars.Cr))
    End Sub

    Private Shared Function ColorOf(box As RichTextBox, text As String) As Color
        ' Selects one character at the first occurrence of text, so the color read is that of the
        ' line's start.
        box.Select(box.Text.IndexOf(text), 1)
        Return box.SelectionColor
    End Function

    <Fact>
    Public Sub ConnectAnswerEnablesAuthkeyOrWarnsOfOutdatedServer()
        Using peer = Connected()
            Assert.True(peer.Form.txtKey.Enabled)
            Assert.Equal("Please enter your login information...", peer.Form.lblInfo.Text)
        End Using
        Using peer As New Peer
            peer.Receive(1)
            Assert.Contains("outdated server specs", Peer.MessageDuring(Sub() peer.Send(1, CByte(0))))
            Assert.False(peer.Form.txtKey.Enabled)
            ' Once the box is closed the client reads on; a ping's echo shows it has.
            peer.Send(8, 5)
            peer.Receive(8)
        End Using
        modDeclares.Sock = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        Using form As New frmMain
            Assert.Equal("Could not connect to the server.", Peer.MessageDuring(AddressOf form.Show))
        End Using
    End Sub

    <Fact>
    Public Sub RememberedCredentialsFillTheBoxesAndRememberMeSavesThem()
        Dim settings = Global.SkychatClient.My.MySettings.Default
        settings.Username = "alice"
        ' A plain-text password: Load's decryption fails on it and the catch puts it in the box
        ' unchanged.
        settings.Password = "secret"
        Using peer = Connected(0)
            Assert.Equal("alice", peer.Form.txtUser.Text)
            Assert.Equal("secret", peer.Form.txtPass.Text)
            peer.Form.txtUser.Text = "bob"
            peer.Form.txtPass.Text = "hunter2"
            Click(peer.Form.PictureBox2)
            peer.Receive(2)
            ' With the remember box unchecked the login packet still goes out, but nothing is
            ' saved.
            Assert.Equal("alice", settings.Username)
            peer.Form.chkRemember.Checked = True
            Click(peer.Form.PictureBox2)
            peer.Receive(2)
        End Using
        ' Reload discards the in-memory values and rereads what Save stored.
        settings.Reload()
        Assert.Equal("bob", settings.Username)
        ' The password is stored as base64 of the data-protected bytes, so the typed text must not
        ' appear in it.
        Assert.DoesNotContain("hunter2", settings.Password)
        Using peer = Connected(0)
            Assert.Equal("hunter2", peer.Form.txtPass.Text)
        End Using
    End Sub

    <Fact>
    Public Sub CreateAccountRefusesAKeyThatIsNotNineDigits()
        Using peer = Connected()
            modDeclares.Key = 7
            peer.Form.txtKey.Text = "12345678"
            Assert.Contains("exactly nine numbers", Peer.MessageDuring(Sub() Click(peer.Form.PictureBox3)))
            ' Nine characters pass the length check, but the letters make IsNumeric false.
            peer.Form.txtKey.Text = "1234e678x"
            Assert.Contains("only be made of numbers", Peer.MessageDuring(Sub() Click(peer.Form.PictureBox3)))
            ' Both refusals leave the handler before send_SC_CREATEACCOUNT, so after a short wait
            ' no bytes have arrived and Key still holds the marker 7.
            Thread.Sleep(100)
            Assert.Equal(0, peer.Sock.Available)
            Assert.Equal(7, modDeclares.Key)
        End Using
    End Sub

    <Fact>
    Public Sub CreateAccountSendsTheKeyAndShowsTheAnswer()
        Using peer = Connected()
            peer.Form.txtUser.Text = "carol"
            peer.Form.txtPass.Text = "pw"
            peer.Form.txtKey.Text = "123456789"
            Click(peer.Form.PictureBox3)
            ' Packet 7 holds the name as a null-terminated string, the hash length 20, the single
            ' hash of the password and the key as an Integer.
            Assert.Equal(Peer.Payload("carol", CShort(20), New libHash.libHash().SHA1SingleHash("pw"), 123456789), peer.Receive(7))
            peer.Send(7, CByte(5))
            Peer.Pump(Function() peer.Form.lblInfo.Text = "Invalid or in-use AUTHKEY.")
        End Using
    End Sub

    <Fact>
    Public Sub LoginSendsTheDoubleHashAndEntersChat()
        Using peer = Connected()
            peer.Form.txtUser.Text = "dave"
            peer.Form.txtPass.Text = "pw"
            Click(peer.Form.PictureBox2)
            ' Login hashes the password with both tokens, so the expected bytes use the client's
            ' ClientToken and this test's Token.
            Assert.Equal(Peer.Payload("dave", CShort(20), New libHash.libHash().SHA1DoubleHash("pw", modDeclares.ClientToken, Token)), peer.Receive(2))
            peer.Send(2, CByte(0))
            ' Once login answers 0, the client asks to enter chat with packet 3 holding one zero
            ' byte.
            Assert.Equal({CByte(0)}, peer.Receive(3))
            peer.Send(3, CByte(0))
            ' An answer of 0 there swaps the login panel for the chat, the channel list and the
            ' send box.
            Peer.Pump(Function() peer.Form.rtbChat.Visible)
            Assert.True(peer.Form.lvchannel.Visible And peer.Form.txtSend.Visible)
            Assert.False(peer.Form.Panel1.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub RefusedLoginAndFailedChatEntryAreShown()
        Using peer = Connected()
            peer.Form.txtKey.Text = "123456789"
            ' A filled key before login only brings the advisory box; the login packet still
            ' follows.
            Assert.Contains("not needed for logging in", Peer.MessageDuring(Sub() Click(peer.Form.PictureBox2)))
            peer.Receive(2)
            peer.Send(2, CByte(1))
            Peer.Pump(Function() peer.Form.lblInfo.Text = "Incorrect password!")
            peer.Send(3, CByte(1))
            Peer.Pump(Function() peer.Form.rtbChat.Text.Contains("Error: Failed to enter chat."))
            Assert.Equal(0, peer.Sock.Available)
            Assert.False(peer.Form.rtbChat.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ChatEventsAndNewsLandInTheChatAndChannelList()
        Using peer = Connected()
            peer.Form.txtUser.Text = "me"
            ' Packet 5 fields: event kind, an Integer 0, ping, then user and text as
            ' null-terminated strings.
            Dim chatEvent = Sub(kind As Byte, ping As Integer, user As String, text As String) peer.Send(5, kind, 0, ping, user, text)
            ' Per the checks below, 6 names the channel, 0 lists a user with a ping, 1 adds a user
            ' with an arrival line, 2 removes one with a departure line, and 4, 5, 7, 8, 9 and 10
            ' write chat, plain, [GLOBAL], (To ...), (From: ...) and plain lines.
            chatEvent(6, 0, "", "Lobby")
            chatEvent(0, 12, "me", "")
            chatEvent(0, 30, "frank", "")
            chatEvent(1, 5, "gina", "")
            chatEvent(2, 0, "frank", "")
            chatEvent(4, 0, "me", "hi all")
            chatEvent(4, 0, "gina", "hello me")
            chatEvent(5, 0, "", "server restarts soon")
            chatEvent(7, 0, "op", "to everyone")
            chatEvent(8, 0, "gina", "psst")
            chatEvent(9, 0, "gina", "psst back")
            chatEvent(10, 0, "", "you are muted")
            Dim chat = peer.Form.rtbChat
            ' Waiting for the last event's line means the earlier ones have been handled too.
            Peer.Pump(Function() chat.Text.Contains("you are muted"))
            ' Length 23 is the 4-byte header plus the 18 characters of the news and its null.
            Dim news = Peer.Payload(CByte(23), CByte(10), CShort(23), "Welcome to Skychat")
            ' Sending 6 bytes and then the rest checks that the client joins a packet split across
            ' reads.
            peer.Sock.Send(news, 6, SocketFlags.None)
            Thread.Sleep(100)
            peer.Sock.Send(news.Skip(6).ToArray())
            Peer.Pump(Function() chat.Text.Contains("Welcome to Skychat"))
            Dim channel = peer.Form.lvchannel
            Assert.Equal("Lobby", channel.Columns(0).Text)
            Assert.Equal("[2]", channel.Columns(1).Text)
            Assert.Equal({"me 12ms", "gina 5ms"}, channel.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & " " & i.SubItems(1).Text))
            For Each line In {"Joined channel: Lobby", "-- gina has entered the channel.", "-- frank has left the channel.",
                              "me: hi all", "gina: hello me", "server restarts soon", "[GLOBAL] op: to everyone",
                              "(To gina): psst", "(From: gina): psst back", "you are muted"}
                Assert.Contains(line, chat.Text)
            Next
            ' The user's own lines come out Aquamarine, other users' lines Gold and news SkyBlue.
            Assert.Equal(Color.Aquamarine, ColorOf(chat, "me: hi"))
            Assert.Equal(Color.Gold, ColorOf(chat, "gina: hello"))
            Assert.Equal(Color.SkyBlue, ColorOf(chat, "Welcome"))
        End Using
    End Sub

    <Fact>
    Public Sub EnterSendsTheLineAndClearsTheBox()
        Using peer = Connected()
            peer.Form.txtSend.Text = "hello"
            PressEnter(peer)
            Assert.Equal(Peer.Payload("hello"), peer.Receive(4))
            Assert.Equal("", peer.Form.txtSend.Text)
        End Using
    End Sub

    <Fact>
    Public Sub PingIsEchoedAndTheTimerSendsKeepAlive()
        Using peer = Connected()
            peer.Send(8, 987654)
            Assert.Equal(Peer.Payload(987654), peer.Receive(8))
            Peer.Raise(peer.Form.tmrKeepAlive, "OnTick", EventArgs.Empty)
            Assert.Equal({CByte(0)}, peer.Receive(9))
        End Using
    End Sub

    <Fact>
    Public Sub TitleDragMovesTheFormAndTheTrayIconRestoresIt()
        Using peer = Connected()
            Dim form = peer.Form
            form.Location = New Point(100, 100)
            ' Pressing at (100, 10) and moving to (110, 5) gives Left 100 - (100 - 110) = 110 and
            ' Top 100 - (10 - 5) = 95.
            Peer.Raise(form.PictureBox1, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 100, 10, 0))
            Peer.Raise(form.PictureBox1, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 110, 5, 0))
            Assert.Equal(New Point(110, 95), form.Location)
            Click(form.lblMinimize)
            Assert.False(form.Visible)
            Assert.True(form.NotifyIcon1.Visible)
            Peer.Raise(form.NotifyIcon1, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
            Assert.True(form.Visible)
            Assert.Equal(FormWindowState.Normal, form.WindowState)
            Assert.False(form.NotifyIcon1.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ClosedOrResetConnectionShowsTheDisconnectMessageAndKeepsUnsentText()
        For Each abortive In {False, True}
            Using peer = Connected()
                Dim client = modDeclares.Sock
                ' A zero-timeout linger makes the close reset the connection instead of ending it
                ' normally, so both ways of losing the server are covered.
                If abortive Then peer.Sock.LingerState = New LingerOption(True, 0)
                Assert.Equal("You have been disconnected.", Peer.MessageDuring(AddressOf peer.Sock.Close))
                Peer.Pump(Function()
                              Try
                                  ' Available is never negative, so this waits until reading it
                                  ' throws because the client has disposed its socket.
                                  Return client.Available < 0
                              Catch ex As ObjectDisposedException
                                  Return True
                              End Try
                          End Function)
                peer.Form.txtSend.Text = "unsent"
                ' By now Sock.Connected is false, so Enter leaves the text in place.
                PressEnter(peer)
                Assert.Equal("unsent", peer.Form.txtSend.Text)
            End Using
        Next
    End Sub

End Class

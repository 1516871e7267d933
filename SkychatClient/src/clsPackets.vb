''' <summary>
''' Turns server packets into user-interface changes and builds the client's own packets through
''' clsBuffer. ParseSC picks a handler by the ID byte; each handler decodes its payload, leaves its
''' result in shared modDeclares fields (bData, AddChatText, AddChatColor, InfoMsg), then calls
''' form.Invoke with an argument-less delegate that reads those fields on the form's thread. Login
''' depends on call order: send_SC_REQUESTCONNECT sets ClientToken, the server's reply stores
''' ServerToken, and send_SC_LOGIN hashes the password with both tokens. A successful login reply
''' immediately sends the enter-chat request, and a ping from the server is echoed back with the
''' same value.
''' </summary>
Public Class clsPackets

    Public Sub ParseSC(ByVal Data As Byte())

        ' Byte 0 is the frame marker and byte 1 the packet ID; IDs not listed here, such as 4,
        ' which the client only sends, are ignored.
        Select Case Data(1)
            Case 1 : recv_SC_REQUESTCONNECT(Data)
            Case 2 : recv_SC_LOGIN(Data)
            Case 3 : recv_SC_ENTERCHAT(Data)
            Case 5 : recv_SC_CHATEVENT(Data)
            Case 7 : recv_SC_CREATEACCOUNT(Data)
            Case 8 : recv_SC_PING(Data)
            Case 10 : recv_SC_NEWS(Data)
        End Select

    End Sub

#Region "Packet parsers"

    Private Sub recv_SC_CHATEVENT(ByVal Data As Byte())

        ' The packet travels through a shared field because the delegate takes no arguments;
        ' Invoke waits for CHATEVENTInvoke to finish, so this call's data is read before the next
        ' packet can replace it.
        modDeclares.bData = Data

        Dim myInvoke As New modDeclares.myDel(AddressOf CHATEVENTInvoke)

        modDeclares.form.Invoke(myInvoke)

    End Sub

    Private Sub recv_SC_NEWS(ByVal Data As Byte())

        Dim buffer As New clsBuffer
        Dim myInvoke As New modDeclares.myDel(AddressOf AddChatInvoke)

        buffer.SCReader(Data)

        ' The news payload is a single NUL-terminated string.
        modDeclares.AddChatText = buffer.ReadCString
        modDeclares.AddChatColor = Color.SkyBlue

        modDeclares.form.Invoke(myInvoke)

    End Sub

    Private Sub CHATEVENTInvoke()

        Dim buffer As New clsBuffer
        buffer.SCReader(bData)

        Dim chatEvent As Integer
        ' The payload is positional: event byte, flags Int32, ping Int32, user string, text
        ' string, so every field is read in that order whatever the event type.
        chatEvent = buffer.ReadByte

        Dim flags As Integer
        flags = buffer.ReadInt32
        Dim ping As Integer
        ping = buffer.ReadInt32
        Dim user As String
        Dim text As String
        Dim lvi As ListViewItem

        user = buffer.ReadCString
        text = buffer.ReadCString

        Select Case chatEvent
            Case 0 'user
                lvi = modDeclares.form.lvchannel.Items.Add(user, 0)
                lvi.SubItems.Add(ping & "ms")
                lvi = Nothing
                ' Column 1's header shows the user count, for example "[3]" after three entries.
                modDeclares.form.lvchannel.Columns.Item(1).Text = "[" & modDeclares.form.lvchannel.Items.Count & "]"
            Case 1 'user joined
                ' Unlike event 0, joins add the item with the user name as its key as well as its
                ' text.
                lvi = modDeclares.form.lvchannel.Items.Add(user, user, 0)
                lvi.SubItems.Add(ping & "ms")
                lvi = Nothing
                modDeclares.form.lvchannel.Columns.Item(1).Text = "[" & modDeclares.form.lvchannel.Items.Count & "]"
                modFunctions.AddChat(Color.SeaGreen, "-- " & user & " has entered the channel.")
            Case 2 'user left
                ' The leaving user is found by exact text match (not a prefix search) starting at
                ' item 0.
                modDeclares.form.lvchannel.Items.Remove(modDeclares.form.lvchannel.FindItemWithText(user, False, 0, False))
                modDeclares.form.lvchannel.Columns.Item(1).Text = "[" & modDeclares.form.lvchannel.Items.Count & "]"
                modFunctions.AddChat(Color.DarkGray, "-- " & user & " has left the channel.")
            Case 3 'user flags
            Case 4 'talk
                ' The local user's own lines are told apart by comparing with the name typed into
                ' txtUser, and are shown in a different colour.
                If user = modDeclares.form.txtUser.Text Then
                    modFunctions.AddChat(Color.Aquamarine, user, Color.WhiteSmoke, ": " & text)
                Else
                    modFunctions.AddChat(Color.Gold, user, Color.WhiteSmoke, ": " & text)
                End If
            Case 5 'broadcast
                modFunctions.AddChat(Color.Gold, text)
            Case 6 'channel join
                modFunctions.AddChat(Color.Gold, "Joined channel: " & text)
                ' Entering a channel renames column 0 and empties the list, so later user events
                ' build the new channel's roster.
                modDeclares.form.lvchannel.Columns(0).Text = text
                modDeclares.form.lvchannel.Items.Clear()
            Case 7 'global message
                modFunctions.AddChat(Color.SkyBlue, "[GLOBAL] " & user & ": " & text)
            Case 8 'whisper to
                modFunctions.AddChat(Color.DarkGreen, "(To " & user & "): " & text)
            Case 9 'whisper from
                modFunctions.AddChat(Color.DarkGreen, "(From: " & user & "): " & text)
            Case 10 'info
                modFunctions.AddChat(Color.IndianRed, text)
        End Select

    End Sub

    Public Sub send_SC_CHATSEND(ByVal strText As String)

        Dim buffer As New clsBuffer

        buffer.InsertCString(strText)
        buffer.SendPacket(4)

    End Sub

    Private Sub recv_SC_ENTERCHAT(ByVal Data As Byte())

        Dim buffer As New clsBuffer
        buffer.SCReader(Data)

        Dim Num As Integer
        Num = buffer.ReadByte

        Dim myInvoke As New modDeclares.myDel(AddressOf WindowVisible)

        ' Cleared first so that a result code other than 0 or 1 leaves no stale text behind.
        modDeclares.AddChatText = ""

        Select Case Num
            Case 0 ' sucessfully entered chat

                modDeclares.form.Invoke(myInvoke)

            Case 1 ' failed to enter chat

                modDeclares.AddChatText = "Error: Failed to enter chat."
                modDeclares.AddChatColor = Color.IndianRed
                modDeclares.form.Invoke(New modDeclares.myDel(AddressOf AddChatInvoke))

        End Select

    End Sub


    Public Sub send_SC_CREATEACCOUNT(ByVal strAccount As String, ByVal strPassword As String, Optional ByVal AUTHKEY As Integer = 0)

        Dim buffer As New clsBuffer
        Dim libHash As New libHash.libHash
        ' Account creation sends a single SHA-1 hash; its length goes first as Int16, then the
        ' hash bytes, then the AUTHKEY as Int32, which is 0 unless one is given.
        Dim SHA1 As Byte() = libHash.SHA1SingleHash(strPassword)

        buffer.InsertCString(strAccount)
        buffer.InsertInt16(SHA1.Length)
        buffer.InsertByteArray(SHA1)
        buffer.InsertInt32(AUTHKEY)
        buffer.SendPacket(7)

    End Sub

    Private Sub recv_SC_CREATEACCOUNT(ByVal data As Byte())

        Dim buffer As New clsBuffer
        buffer.SCReader(data)

        Dim Num As Integer
        Num = buffer.ReadByte
        Dim myInvoke As New myDel(AddressOf modFunctions.InfoChange)

        ' With an unlisted code, InfoMsg keeps its earlier value, and that earlier message is
        ' shown again by the Invoke below.
        Select Case Num
            Case 0 ' created account
                modDeclares.InfoMsg = "Account created successfully."
            Case 1
                modDeclares.InfoMsg = "Account is already created."
            Case 2
                modDeclares.InfoMsg = "Illegal characters supplied."
            Case 3
                modDeclares.InfoMsg = "Account has been banned."
            Case 4
                modDeclares.InfoMsg = "Illegal characters supplied."
            Case 5
                modDeclares.InfoMsg = "Invalid or in-use AUTHKEY."
            Case Else

        End Select

        modDeclares.form.Invoke(myInvoke)

    End Sub

    Public Sub send_SC_LOGIN(ByVal strUsername As String, ByVal strPassword As String, Optional ByVal strKey As Object = 1)

        Dim buffer As New clsBuffer
        Dim libHash As New libHash.libHash
        ' The double hash mixes in ClientToken and ServerToken, so both the connect request and
        ' the server's reply to it must come before this call.
        Dim SHA1DBL() As Byte = libHash.SHA1DoubleHash(strPassword, ClientToken, ServerToken)

        buffer.InsertCString(strUsername)
        buffer.InsertInt16(SHA1DBL.Length)
        buffer.InsertByteArray(SHA1DBL)
        buffer.SendPacket(2)
    End Sub

    Private Sub send_SC_ENTERCHAT()

        Dim buffer As New clsBuffer

        ' The enter-chat request carries one zero byte under ID 3; the server answers with ID 3,
        ' handled by recv_SC_ENTERCHAT.
        buffer.InsertByte(0)
        buffer.SendPacket(3)

    End Sub


    Public Sub recv_SC_LOGIN(ByVal data As Byte())

        Dim buffer As New clsBuffer
        buffer.SCReader(data)

        Dim Num As Integer
        Num = buffer.ReadByte

        Dim myInvoke As New myDel(AddressOf modFunctions.InfoChange)

        Select Case Num
            Case 0
                modDeclares.InfoMsg = "Successfully logged in!"
                ' The enter-chat request goes out before the success message is shown.
                send_SC_ENTERCHAT()
            Case 1
                modDeclares.InfoMsg = "Incorrect password!"
            Case 2
                modDeclares.InfoMsg = "Account does not exist."
            Case 3
                modDeclares.InfoMsg = "Your account has been locked."
            Case 4
                modDeclares.InfoMsg = "Invalid AUTHKEY."
            Case 5
                modDeclares.InfoMsg = "Your AUTHKEY is disabled."
            Case 6
                modDeclares.InfoMsg = "Server is closed, come back later."
        End Select

        modDeclares.form.Invoke(myInvoke)

    End Sub

    Private Sub recv_SC_PING(ByVal Data As Byte())

        Dim buffer As New clsBuffer
        buffer.SCReader(Data)

        Dim pingVal As Integer
        ' The server's Int32 value is sent back unchanged under ID 8.
        pingVal = buffer.ReadInt32
        send_SC_PING(pingVal)

    End Sub

    Private Sub send_SC_PING(ByVal pingVal As Integer)

        Dim buffer As New clsBuffer

        buffer.InsertInt32(pingVal)
        buffer.SendPacket(8)

    End Sub

    Public Sub send_SC_REQUESTCONNECT(ByVal bytVersion As Byte)

        Dim buffer As New clsBuffer
        ' TickCount, the milliseconds since system start, serves as the client's token for the
        ' later login hash.
        ClientToken = Environment.TickCount

        buffer.InsertByte(bytVersion)
        buffer.InsertInt32(ClientToken)
        buffer.SendPacket(1)

    End Sub

    Private Sub recv_SC_REQUESTCONNECT(ByVal Data As Byte())

        Dim buffer As New clsBuffer
        buffer.SCReader(Data)

        Dim versionAccepted As Integer
        Dim authkeyEnabled As Integer
        versionAccepted = buffer.ReadByte()

        Select Case versionAccepted
            Case 1 'accepted server
                ' An accepted reply holds the status byte, an AUTHKEY flag byte and then the
                ' server token, and they must be read in this order.
                authkeyEnabled = buffer.ReadByte

                Dim myInvoke As New modDeclares.myDel(AddressOf modFunctions.AUTHKEY)
                If authkeyEnabled = 1 Then
                    ' Invoke is synchronous, so the AUTHKEY handler on the form runs to completion
                    ' before ServerToken is stored below.
                    modDeclares.form.Invoke(myInvoke)
                End If

                modDeclares.ServerToken = buffer.ReadInt32()

            Case 0 'old version
                MessageBox.Show("The version of the client you're using is using outdated server specs.  It must be updated for the new system", "SkyNET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Case Else

        End Select

    End Sub

#End Region

End Class

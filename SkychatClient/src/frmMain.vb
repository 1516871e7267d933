''' <summary>
''' Runs the client window. On load it connects the socket and fills in saved credentials. Its
''' button and key handlers then send login, account-creation and chat packets through clsPackets.
''' PictureBox1 acts as a drag handle using the offset stored in xPos and yPos. Minimizing hides the
''' window behind a tray icon, and a timer sends a small packet on each tick. Registration sets the
''' shared Key from modDeclares before sending it.
''' </summary>
Public Class frmMain
    Public sockClass As New clsSocket
    ''' <summary>
    ''' This is the cursor offset inside PictureBox1 at mouse down. MouseMove uses it so the grabbed
    ''' point follows the cursor.
    ''' </summary>
    Public xPos As Integer
    Public yPos As Integer

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        form = Me
        ' Connects to the saved server on port 9732 before the credentials are filled in.
        sockClass.ConnectSocket(My.Settings.Server, 9732)
        txtUser.Text = My.Settings.Username
        ' The password is kept encrypted for this user; one saved in plain text before still loads.
        Try
            ' Reverses the save in the login handler by decoding Base64, unprotecting under the
            ' current Windows user and reading UTF-8.
            txtPass.Text = System.Text.Encoding.UTF8.GetString(ProtectedData.Unprotect(Convert.FromBase64String(My.Settings.Password), Nothing, DataProtectionScope.CurrentUser))
        Catch ex As FormatException
            txtPass.Text = My.Settings.Password
        Catch ex As CryptographicException
            txtPass.Text = My.Settings.Password
        End Try

    End Sub

    Private Sub txtSend_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSend.KeyPress

        ' Enter sends the message. The box is cleared and the key marked handled only while
        ' connected, so offline text stays in place.
        If e.KeyChar = ControlChars.Cr Then
            If Sock.Connected Then
                Dim Packets As New clsPackets
                Call Packets.send_SC_CHATSEND(txtSend.Text)

                txtSend.Text = vbNullString
                e.Handled = True

            End If
        End If

    End Sub


    Private Sub PictureBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox2.Click
        Dim Packets As New clsPackets
        ' Text in txtKey only brings up a notice here. Login still goes ahead, and the key is not
        ' sent.
        If txtKey.Text.Length >= 1 Then
            MessageBox.Show("For future reference, the AUTHKEY is not required to be filled out unless you're creating an account.  It is not needed for logging in.", "SkyNET", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        lblInfo.Text = "Logging in..."
        Packets.send_SC_LOGIN(txtUser.Text, txtPass.Text, 1)
        ' Credentials are saved whenever the box is checked, right after the login packet is sent,
        ' the password encrypted for this user.
        If chkRemember.Checked = True Then
            My.Settings.Username = txtUser.Text
            ' CurrentUser scope means only the same Windows account can unprotect it at Load.
            ' Base64 turns the bytes into a string the settings can hold.
            My.Settings.Password = Convert.ToBase64String(ProtectedData.Protect(System.Text.Encoding.UTF8.GetBytes(txtPass.Text), Nothing, DataProtectionScope.CurrentUser))
            My.Settings.Save()

        End If
    End Sub

    Private Sub PictureBox3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox3.Click
        Dim Packets As New clsPackets
        ' The status is set before validation, so it stays shown even when a warning ends the sub
        ' early.
        lblInfo.Text = "Registering your account.."
        ' The checks run only when txtKey is enabled; otherwise Key keeps its earlier value.
        If txtKey.Enabled = True Then
            ' Nine numeric characters fit in Integer, up to 999999999. For example, "123456789"
            ' gives Key = 123456789.
            If Len(txtKey.Text) = 9 Then
                If IsNumeric(txtKey.Text) = True Then
                    Key = CInt(txtKey.Text)
                Else
                    MessageBox.Show("Your AUTHKEY must only be made of numbers.", "SkyNET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            Else
                MessageBox.Show("Your AUTHKEY is not long enough, it must be exactly nine numbers.", "SkyNET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        End If
        Packets.send_SC_CREATEACCOUNT(txtUser.Text, txtPass.Text, Key)

    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        xPos = e.X
        yPos = e.Y
    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Example: grabbed at xPos 50 with the cursor now at e.X 60, so Left grows by 10.
            Me.Left = Me.Left - (xPos - e.X)
            Me.Top = Me.Top - (yPos - e.Y)
        End If
    End Sub

    Private Sub lblClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblClose.Click
        Application.Exit()
    End Sub

    Private Sub lblMinimize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblMinimize.Click
        Me.WindowState = FormWindowState.Minimized
        ' Hiding the minimized window takes it off the taskbar, leaving the tray icon as the way
        ' back.
        Me.Hide()
        NotifyIcon1.Icon = Me.Icon
        NotifyIcon1.Text = "Skychat"
        NotifyIcon1.Visible = True
    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        Me.Show()
        ' Show runs first so the Normal state applies to a visible window.
        Me.WindowState = FormWindowState.Normal
        NotifyIcon1.Visible = False
    End Sub

    Private Sub tmrKeepAlive_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrKeepAlive.Tick
        Dim Buffer As New clsBuffer
        ' Each tick sends a body of one zero byte with SendPacket argument 9.
        Buffer.InsertByte(0)
        Buffer.SendPacket(9)
    End Sub


End Class

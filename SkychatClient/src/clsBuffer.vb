Imports System.IO
Imports System.Net.Sockets

Public Class clsBuffer
    ''' <summary>
    ''' buffer accumulates an outgoing payload for SendPacket, while reader holds one whole incoming
    ''' packet that the Read methods walk forward through from a shared position.
    ''' </summary>
    Dim buffer As New MemoryStream
    Dim reader As New MemoryStream

    Public Sub InsertCString(ByVal strData As String)

        ' The string goes out as ASCII followed by a 0 terminator, so "hi" takes three bytes;
        ' ReadCString on the receiving side stops at that 0.
        Me.buffer.Write(System.Text.Encoding.ASCII.GetBytes(strData), 0, strData.Length)
        Me.buffer.WriteByte(0)

    End Sub

    Public Sub InsertInt16(ByVal shtData As Int16)

        ' BitConverter writes in the machine's byte order, which on little-endian hosts matches
        ' the low-byte-first decoding in ReadInt16 and ReadInt32.
        Me.buffer.Write(BitConverter.GetBytes(shtData), 0, 2)

    End Sub

    Public Sub InsertInt32(ByVal intData As Int32)

        Me.buffer.Write(BitConverter.GetBytes(intData), 0, 4)

    End Sub

    Public Sub InsertByteArray(ByVal bytArray As Byte())

        Me.buffer.Write(bytArray, 0, bytArray.Length)

    End Sub

    Public Sub InsertByte(ByVal byt As Byte)

        Me.buffer.WriteByte(byt)

    End Sub

    ''' <summary>
    ''' Combines two bytes low-first: GetWORD(7, 1) gives 1 &lt;&lt; 8 + 7 = 263.
    ''' </summary>
    Public Function GetWORD(ByVal bytByte1 As Byte, ByVal bytByte2 As Byte) As Integer
        Dim intChar1 As Integer = bytByte1
        Dim intChar2 As Integer = bytByte2
        Dim intWord As Integer

        intWord = intChar2 << 8
        intWord += intChar1

        Return intWord
    End Function

    Public Sub SendPacket(ByVal packetID As Byte)

        Dim packet As New MemoryStream
        Dim temp() As Byte

        ' Copies the whole payload out before the frame is built around it.
        ReDim temp((buffer.Length - 1))

        Me.buffer.Seek(0, SeekOrigin.Begin)
        Me.buffer.Read(temp, 0, buffer.Length)

        ' Frame layout is the marker byte 23, the packet ID, a two-byte length, then the payload.
        packet.WriteByte(23)
        packet.WriteByte(packetID)
        ' The length counts the four header bytes too, so a payload of "hi" plus terminator (3
        ' bytes) gives 7; only the low two bytes of the Int64 length are written.
        packet.Write(BitConverter.GetBytes(Me.buffer.Length + 4), 0, 2)
        packet.Write(temp, 0, temp.Length)
        packet.Seek(0, SeekOrigin.Begin)
        Array.Resize(temp, packet.Length)
        packet.Read(temp, 0, packet.Length)

        If Sock.Connected = True Then
            Sock.Send(temp, 0, packet.Length, SocketFlags.None)
        End If

    End Sub

    Public Sub SCReader(ByVal byteData As Byte())

        reader.Write(byteData, 0, byteData.Length)
        ' Position 4 skips the marker, ID and length, so the first Read call returns the first
        ' payload byte.
        reader.Seek(4, SeekOrigin.Begin)

    End Sub


    Public Function ReadByte() As Integer

        Return reader.ReadByte

    End Function

    Public Function ReadCString() As String

        Dim str As String = ""

        ' Reads one byte per pass until a 0 arrives, then drops that 0 from the result; if no 0
        ' turns up within reader.Length passes, "" is returned.
        For i As Integer = 0 To reader.Length - 1
            str += Convert.ToChar(reader.ReadByte)
            If str.Substring(i, 1) = ControlChars.NullChar Then
                str = str.Substring(0, str.Length - 1)
                Return str
            End If
        Next

        Return ""

    End Function

    Public Function ReadByteArray(ByVal intBytes As Integer) As Byte()

        Dim bytArray(intBytes - 1) As Byte
        reader.Read(bytArray, 0, intBytes)

        Return bytArray

    End Function

    Public Function ReadInt16() As Integer

        Dim bytFirstByte As Byte = reader.ReadByte
        Dim bytSecondByte As Byte = reader.ReadByte
        Dim shtWord As Integer

        shtWord = CInt(bytSecondByte) << 8
        shtWord += bytFirstByte

        Return shtWord

    End Function

    Public Function ReadInt32() As Integer

        Dim bytFirstByte As Byte = reader.ReadByte
        Dim bytSecondByte As Byte = reader.ReadByte
        Dim bytThirdByte As Byte = reader.ReadByte
        Dim bytFourthByte As Byte = reader.ReadByte
        Dim intDWord As Integer

        ' Bytes are assembled low-first, so the fourth byte lands in the sign bit and a value of
        ' 128 or more there gives a negative result.
        intDWord = CInt(bytFourthByte) << 24
        intDWord += CInt(bytThirdByte) << 16
        intDWord += CInt(bytSecondByte) << 8
        intDWord += bytFirstByte

        Return intDWord

    End Function
End Class

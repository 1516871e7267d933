' Shared packet buffers, socket, received bytes and the registration Key that frmMain sends.
Imports System.Net.Sockets
Partial Module modDeclares
    Public PacketBuffer As clsBuffer
    Public DestPacket As clsBuffer
    Public Receiveddata() As Byte
    Public mySocket As Socket


    Public Buffer() As Byte
    Public Key As Integer
End Module

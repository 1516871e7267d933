Imports System.Net.Dns
Imports System.Net.Sockets

Partial Module modDeclares
    Public Delegate Sub myDel()  'These two are for the invokes for GUI threads
    Public form As frmMain
    ''' <summary>
    ''' One socket, created when the module loads and shared by all callers.
    ''' </summary>
    Public Sock As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
    Public bData() As Byte    'The chat event packet, handed to the GUI thread
    ''' <summary>
    ''' Set together with AddChatColor before AddChatInvoke runs, which clears it.
    ''' </summary>
    Public AddChatText As String
    Public AddChatColor As Color
    Public ClientToken As Integer   'Client Server authentication Token
    Public ServerToken As Integer
    Public InfoMsg As String    'Infotext
End Module

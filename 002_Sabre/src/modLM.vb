Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' The program's shared state: the users online, the open IM windows, the block list, and the
''' one UDP socket everything is sent from.
''' </summary>
Module modLM
    ' clsUser objects, keyed by VisibleUsername.
    Friend colUsers As New Collection
    ' frmIM objects, keyed by the IP address's string.
    Friend colIMForms As New Collection
    ' Blocked IP addresses, as strings.
    Friend colBlock As New List(Of String)
    Friend MyAway As Boolean = False
    Friend MyAwayMessage As String = ""
    Friend SilentMode As Boolean = False
    ' The user whose info was last asked for (clsUser.GetInfo).
    Friend RequestedInfo As clsUser

    Private UDPClient As UdpClient

    Friend Declare Function SetWindowPos Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As Integer) As Integer

    ''' <summary>
    ''' Opens the program's socket on Options.Port, able to broadcast.
    ''' </summary>
    Friend Sub OpenSocket()
        UDPClient = New UdpClient(Options.Port)
        UDPClient.EnableBroadcast = True
    End Sub

    Friend Sub CloseSocket()
        UDPClient.Close()
    End Sub

    ''' <summary>
    ''' Sends Message as one datagram to IP on Options.Port.
    ''' </summary>
    ''' <returns>True when it went out, False when sending failed.</returns>
    Friend Function UDP_MessageUnicast(ByVal IP As IPAddress, ByVal Message As String) As Boolean
        Dim Data As Byte() = Encoding.UTF8.GetBytes(Message)
        Try
            UDPClient.Send(Data, Data.Length, New IPEndPoint(IP, Options.Port))
            Return True
        Catch ex As SocketException
            Return False
        End Try
    End Function
End Module
